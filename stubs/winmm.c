/* Stand-in for winmm.dll's MCI (Module5's playsound and StopSound): there is no sound device here,
   so each MCI command is printed on standard output and reported as done (0). */
#include <stdio.h>

int mciSendStringA(const char *command, char *returnString, int returnLength, int callback)
{
    printf("MCI: %s\n", command);
    fflush(stdout);
    if (returnString != NULL && returnLength > 0)
        returnString[0] = '\0';
    return 0;
}
