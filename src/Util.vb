Namespace Util
    Public Class File
        ''' <summary>Kept open, with its lock, for the life of the process.</summary>
        Private Shared Trava As System.IO.FileStream

        ''' <summary>
        ''' Takes the single-instance lock on Caminho. Returns False when another running copy
        ''' holds it; the lock is released only when this process ends.
        ''' </summary>
        Public Shared Function tranca(ByVal Caminho As String) As Boolean
            Dim arquivo As New System.IO.FileStream(Caminho, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.ReadWrite, System.IO.FileShare.ReadWrite)
            Try
                arquivo.Lock(0, 1)
            Catch ex As System.IO.IOException
                arquivo.Dispose()
                Return False
            End Try
            Trava = arquivo
            Return True
        End Function
    End Class
End Namespace
