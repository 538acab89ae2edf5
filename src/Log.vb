Public Class Log

    ' Uma gravação por vez: o formulário e o serviço de monitoramento gravam nos mesmos arquivos.
    Private Shared ReadOnly _trava As New Object

    'Grava log de eventos
    Public Sub GravarLogEvento(ByVal msg As String)
        ' Resolved against the working directory, not necessarily the executable's folder.
        ' Globals.cpfCnpj must be set, because Path.Combine throws on Nothing.
        Dim dir As String = System.IO.Path.Combine(System.IO.Directory.GetCurrentDirectory(), Globals.cpfCnpj, "log", "eventos")
        ' Uses the local date, so a new file starts at local midnight.
        Dim arq As String = Now.ToString("yyyy-MM-dd") & ".txt"

        'verifica se o diretorio existe
        If Not System.IO.Directory.Exists(dir) Then

            'se nao existir cria o diretorio
            System.IO.Directory.CreateDirectory(dir)
        End If


        SyncLock _trava
            ' Inside a Finally, the Abort that stops the service waits for the entry to be closed. Cut
            ' inside New StreamWriter, it would leave the file open and every later entry would fail.
            Try
            Finally
                Dim myfile = New System.IO.StreamWriter(System.IO.Path.Combine(dir, arq), True)
                ' The extra vbCrLf leaves a blank line after each entry.
                myfile.WriteLine(Now.ToLongTimeString & " -> " & msg & vbCrLf)
                myfile.Close()
            End Try
        End SyncLock
    End Sub


    'Grava log de erros
    Public Sub GravarLogErro(ByVal msg As String, ByRef ex As Exception)
        Dim dir As String = System.IO.Path.Combine(System.IO.Directory.GetCurrentDirectory(), Globals.cpfCnpj, "log", "erros")
        Dim arq As String = Now.ToString("yyyy-MM-dd") & ".txt"

        'verifica se o diretorio existe
        If Not System.IO.Directory.Exists(dir) Then

            'se nao existir cria o diretorio
            System.IO.Directory.CreateDirectory(dir)
        End If

        SyncLock _trava
            ' In a Finally for the same reason as in GravarLogEvento.
            Try
            Finally
                Dim myfile = New System.IO.StreamWriter(System.IO.Path.Combine(dir, arq), True)
                ' ex must not be Nothing. Its ToString includes the stack trace.
                myfile.WriteLine(Now.ToLongTimeString & " : " & msg & vbCrLf & ex.ToString & vbCrLf)
                myfile.Close()
            End Try
        End SyncLock
    End Sub

End Class
