Namespace FileShredder
    ''' <summary>
    ''' Bundles up to five values of any type into one object, so they travel together as a single
    ''' reference.
    ''' </summary>
    Public Class clsThreadingObj
        Public arg0 As Object = Nothing
        Public arg1 As Object = Nothing
        Public arg2 As Object = Nothing
        Public arg3 As Object = Nothing
        Public arg4 As Object = Nothing
        ''' <summary>
        ''' Each argument is optional, and any one left out leaves its field Nothing, so readers
        ''' should check fields before casting them.
        ''' </summary>
        Public Sub New(Optional ByVal arg0 As Object = Nothing, _
            Optional ByVal arg1 As Object = Nothing, _
            Optional ByVal arg2 As Object = Nothing, _
            Optional ByVal arg3 As Object = Nothing, _
            Optional ByVal arg4 As Object = Nothing)
            Me.arg0 = arg0
            Me.arg1 = arg1
            Me.arg2 = arg2
            Me.arg3 = arg3
            Me.arg4 = arg4
        End Sub
    End Class
End Namespace
