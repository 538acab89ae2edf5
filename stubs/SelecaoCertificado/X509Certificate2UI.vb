' Substituta do diálogo de seleção de certificado do Windows: no Mono, X509Certificate2UI.SelectFromCollection
' lança NotImplementedException. O IntegradorA3.vbproj só a compila no programa fora do Windows, e a
' chamada em frmPrincipal.InstanciarCertificado fica como está.
Namespace Global.System.Security.Cryptography.X509Certificates

    Public NotInheritable Class X509Certificate2UI

        ''' <summary>
        ''' Lista a coleção num diálogo com OK e Cancelar. Devolve o(s) certificado(s) escolhido(s), ou
        ''' uma coleção vazia quando nada foi escolhido.
        ''' </summary>
        Public Shared Function SelectFromCollection(ByVal certificates As X509Certificate2Collection, ByVal title As String, ByVal message As String, ByVal selectionFlag As X509SelectionFlag) As X509Certificate2Collection
            Dim escolhidos As New X509Certificate2Collection
            Using dialogo As New Form With {.Name = "frmSelecaoCertificado", .Text = title, .ClientSize = New Drawing.Size(460, 240), .StartPosition = FormStartPosition.CenterScreen, .FormBorderStyle = FormBorderStyle.FixedDialog, .MinimizeBox = False, .MaximizeBox = False}
                Dim lstCertificados As New ListBox With {.Dock = DockStyle.Fill, .SelectionMode = If(selectionFlag = X509SelectionFlag.MultiSelection, SelectionMode.MultiExtended, SelectionMode.One)}
                For Each certificado As X509Certificate2 In certificates
                    lstCertificados.Items.Add(certificado.Subject & " (" & certificado.NotBefore.ToShortDateString & " a " & certificado.NotAfter.ToShortDateString & ")")
                Next
                Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
                Dim btnCancelar As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel}
                Dim pnlBotoes As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
                pnlBotoes.Controls.AddRange(New Control() {btnCancelar, btnOK})
                dialogo.Controls.AddRange(New Control() {lstCertificados, pnlBotoes, New Label With {.Text = message, .Dock = DockStyle.Top}})
                dialogo.AcceptButton = btnOK
                dialogo.CancelButton = btnCancelar
                If dialogo.ShowDialog = DialogResult.OK Then
                    For Each posicao As Integer In lstCertificados.SelectedIndices
                        escolhidos.Add(certificates(posicao))
                    Next
                End If
            End Using
            Return escolhidos
        End Function
    End Class
End Namespace
