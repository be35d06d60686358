' Stand-in for DShowLib, the DirectShow wrapper the webcam graph came from. There is no camera
' here: the program never builds a graph, so DestroyGraph only needs these names.
Namespace Global.DShowLib
    Namespace DSInterface
        Public Interface IGraphBuilder
        End Interface
        Public Interface ISampleGrabber
        End Interface
    End Namespace

    Public Class DSUtility
        Public Shared Sub ReleaseInstance(Of T As Class)(ByRef instance As T)
            instance = Nothing
        End Sub
    End Class

    Public Class DSUtilityPlay
        Public Shared Sub GraphStop(ByVal graph As DSInterface.IGraphBuilder)
        End Sub
    End Class
End Namespace
