<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrincipal
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tsMain = New System.Windows.Forms.ToolStrip()
        Me.tsbMeusDados = New System.Windows.Forms.ToolStripButton()
        Me.tsbSelecionarCertificado = New System.Windows.Forms.ToolStripButton()
        Me.tsbIniciarPararServico = New System.Windows.Forms.ToolStripButton()
        Me.tsbConfigurarProxy = New System.Windows.Forms.ToolStripButton()
        Me.txtAndamento = New System.Windows.Forms.TextBox()
        Me.tsMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'tsMain
        '
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbMeusDados, Me.tsbSelecionarCertificado, Me.tsbIniciarPararServico, Me.tsbConfigurarProxy})
        Me.tsMain.Location = New System.Drawing.Point(0, 0)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsMain.Size = New System.Drawing.Size(414, 67)
        Me.tsMain.TabIndex = 8
        Me.tsMain.Text = "ToolStrip1"
        '
        'tsbMeusDados
        '
        Me.tsbMeusDados.AutoSize = False
        Me.tsbMeusDados.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbMeusDados.Image = My.Resources.Resources.xthumb_data_lms_png_pagespeed_ic_aqbporMKAVJ84gPeId0F
        Me.tsbMeusDados.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbMeusDados.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbMeusDados.Name = "tsbMeusDados"
        Me.tsbMeusDados.Size = New System.Drawing.Size(64, 64)
        Me.tsbMeusDados.Text = "Meus dados"
        '
        'tsbSelecionarCertificado
        '
        Me.tsbSelecionarCertificado.AutoSize = False
        Me.tsbSelecionarCertificado.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSelecionarCertificado.Image = My.Resources.Resources.course_certif
        Me.tsbSelecionarCertificado.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbSelecionarCertificado.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSelecionarCertificado.Name = "tsbSelecionarCertificado"
        Me.tsbSelecionarCertificado.Size = New System.Drawing.Size(64, 64)
        Me.tsbSelecionarCertificado.ToolTipText = "Selecionar certificado"
        '
        'tsbIniciarPararServico
        '
        Me.tsbIniciarPararServico.AutoSize = False
        Me.tsbIniciarPararServico.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbIniciarPararServico.Image = My.Resources.Resources.play
        Me.tsbIniciarPararServico.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbIniciarPararServico.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbIniciarPararServico.Name = "tsbIniciarPararServico"
        Me.tsbIniciarPararServico.Size = New System.Drawing.Size(64, 64)
        Me.tsbIniciarPararServico.Text = "Parado"
        Me.tsbIniciarPararServico.ToolTipText = "Iniciar serviço"
        '
        'tsbConfigurarProxy
        '
        Me.tsbConfigurarProxy.AutoSize = False
        Me.tsbConfigurarProxy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbConfigurarProxy.Enabled = False
        Me.tsbConfigurarProxy.Image = My.Resources.Resources.config
        Me.tsbConfigurarProxy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbConfigurarProxy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbConfigurarProxy.Name = "tsbConfigurarProxy"
        Me.tsbConfigurarProxy.Size = New System.Drawing.Size(64, 64)
        Me.tsbConfigurarProxy.ToolTipText = "Configurar proxy"
        Me.tsbConfigurarProxy.Visible = False
        '
        'txtAndamento
        '
        Me.txtAndamento.BackColor = System.Drawing.SystemColors.Control
        Me.txtAndamento.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtAndamento.Location = New System.Drawing.Point(12, 93)
        Me.txtAndamento.Multiline = True
        Me.txtAndamento.Name = "txtAndamento"
        Me.txtAndamento.Size = New System.Drawing.Size(388, 105)
        Me.txtAndamento.TabIndex = 9
        '
        'frmPrincipal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(414, 210)
        Me.Controls.Add(Me.txtAndamento)
        Me.Controls.Add(Me.tsMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmPrincipal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Integrador A3"
        Me.tsMain.ResumeLayout(False)
        Me.tsMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbMeusDados As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSelecionarCertificado As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbConfigurarProxy As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbIniciarPararServico As ToolStripButton
    Friend WithEvents txtAndamento As TextBox
End Class
