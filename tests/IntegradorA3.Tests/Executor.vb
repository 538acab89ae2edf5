''' <summary>
''' Roda os testes deste assembly com o próprio NUnit. Este executável é o de entrada, com o app.config do
''' programa como configuração, como o IntegradorA3.exe quando roda: o Mono lê My.Settings do executável de
''' entrada. Imprime cada teste, com a mensagem e a pilha de cada falha, e por último, "N passed, N failed"; sai com 1 se algum teste falhou.
''' </summary>
Public Module Executor

    <STAThread>
    Public Function Main(ByVal args As String()) As Integer
        Dim executor As New NUnitTestAssemblyRunner(New DefaultTestAssemblyBuilder)
        executor.Load(GetType(Executor).Assembly, New Dictionary(Of String, Object) From {{"DefaultTimeout", 60000}})
        Dim relatorio As New Relatorio
        executor.Run(relatorio, TestFilter.Empty)
        Console.Write(relatorio.Texto)
        Console.WriteLine(relatorio.Aprovados & " passed, " & relatorio.Reprovados & " failed")
        Return If(relatorio.Reprovados = 0 AndAlso relatorio.Aprovados > 0, 0, 1)
    End Function

    Private Class Relatorio
        Implements ITestListener

        Public Aprovados As Integer
        Public Reprovados As Integer
        Public ReadOnly Texto As New Text.StringBuilder

        Public Sub TestFinished(ByVal resultado As ITestResult) Implements ITestListener.TestFinished
            If resultado.Test.IsSuite Then
                If resultado.ResultState.Site = FailureSite.SetUp Then Texto.AppendLine("FALHOU " & resultado.FullName & ": " & resultado.Message)
            ElseIf resultado.ResultState.Status = TestStatus.Passed Then
                Aprovados += 1
                Texto.AppendLine("ok     " & resultado.FullName)
            Else
                Reprovados += 1
                Texto.AppendLine("FALHOU " & resultado.FullName & vbLf & resultado.Message & vbLf & resultado.StackTrace)
            End If
        End Sub

        Public Sub TestStarted(ByVal teste As ITest) Implements ITestListener.TestStarted
        End Sub

        Public Sub TestOutput(ByVal saida As TestOutput) Implements ITestListener.TestOutput
        End Sub

        Public Sub SendMessage(ByVal mensagem As TestMessage) Implements ITestListener.SendMessage
        End Sub
    End Class
End Module
