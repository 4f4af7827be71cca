Namespace My.Computer
    Friend Class DownloadFile
        Private _p1 As Object
        Private _p2 As Object
        Private _p3 As Object

        ''' <summary>
        ''' Keeps the three arguments unchanged; nothing in the class reads them back.
        ''' </summary>
        Public Sub New(p1 As Object, p2 As Object, p3 As Object)
            _p1 = p1
            _p2 = p2
            _p3 = p3
        End Sub
    End Class
End Namespace
