''' <summary>
''' Edits the dados block of config.xml. Loading fills the UF combo with one entry per SiglaUf
''' value, shows the CPF/CNPJ taken from frmPrincipal.GetCnpj and reselects the numeric UF code
''' stored in the file. Saving rewrites only that block, closes the form and then calls
''' frmPrincipal.CarregarConfiguracoes.
''' </summary>
Public Class frmDados

    Private Sub frmDados_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim ufs As New List(Of UF)
        For Each sigla As Enumeradores.SiglaUf In [Enum].GetValues(GetType(Enumeradores.SiglaUf))
            ufs.Add(New UF(sigla, sigla.ToString))
        Next
        cboUF.DataSource = ufs
        cboUF.DisplayMember = "nome"
        cboUF.ValueMember = "cod"
        txtCpfCnpj.Text = frmPrincipal.GetCnpj()
        Dim uf As Integer
        ' When uf is missing or not a number, the combo keeps the selection it got from the
        ' binding.
        If Integer.TryParse(ArquivoConfiguracao.Ler().<dados>.<uf>.Value, uf) Then cboUF.SelectedValue = uf
    End Sub

    Private Sub btnSalvar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSalvar.Click
        ' A UF vai como seu código numérico; o bloco proxy, se houver, fica como está.
        ArquivoConfiguracao.GravarBloco("dados", <dados><cnpj><%= txtCpfCnpj.Text.Trim %></cnpj><uf><%= cboUF.SelectedValue %></uf></dados>)
        Close()
        frmPrincipal.CarregarConfiguracoes()
    End Sub
End Class
