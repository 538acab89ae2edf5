''' <summary>
''' Edits the proxy block of config.xml. Loading fills the address, user and password boxes from the
''' first proxy element found. Saving gives ArquivoConfiguracao.GravarBloco a new block, or none, so
''' only that block is rewritten, and then closes the form.
''' </summary>
Public Class frmConfiguraProxy

    Private Sub frmConfiguraProxy_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim bloco As XElement = ArquivoConfiguracao.Ler().<proxy>.FirstOrDefault
        If bloco IsNot Nothing Then
            txtEndereco.Text = bloco.<endereco>.Value
            txtUsuario.Text = bloco.<usuario>.Value
            txtSenha.Text = bloco.<senha>.Value
        End If
    End Sub

    Private Sub btnSalvar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSalvar.Click
        ' Sem endereço não há proxy: o bloco sai do config.xml. O bloco dados fica como está.
        ArquivoConfiguracao.GravarBloco("proxy", If(txtEndereco.Text.Trim = "", Nothing, <proxy><endereco><%= txtEndereco.Text.Trim %></endereco><usuario><%= txtUsuario.Text %></usuario><senha><%= txtSenha.Text %></senha></proxy>))
        Close()
    End Sub
End Class
