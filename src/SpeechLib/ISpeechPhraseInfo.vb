' COM interop view of the SAPI phrase-information dispatch interface, exposing the recognized
' rule, its properties and GetText by dispatch ID. TypeIdentifier and the GUID let the runtime
' match it to other embedded copies of the same type.
Imports System.Runtime.InteropServices

Namespace Global.SpeechLib
    <ComImport, Guid("961559CF-4E67-4662-8BF0-D93F1FCD61B3"), TypeIdentifier>
    Public Interface ISpeechPhraseInfo

        <DispId(8)>
        ReadOnly Property Rule As <MarshalAs(UnmanagedType.Interface)> ISpeechPhraseRule
        <DispId(9)>
        ReadOnly Property Properties As <MarshalAs(UnmanagedType.Interface)> ISpeechPhraseProperties

        <DispId(15)>
        Function GetText(<[In]> Optional StartElement As Integer = 0, <[In]> Optional Elements As Integer = -1, <[In]> Optional UseReplacements As Boolean = True) As <MarshalAs(UnmanagedType.BStr)> String
    End Interface
End Namespace
