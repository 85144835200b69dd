<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImpressao
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CRPV = New CrystalDecisions.Windows.Forms.CrystalReportViewer()
        Me.SuspendLayout()
        '
        'CRPV
        '
        Me.CRPV.ActiveViewIndex = -1
        Me.CRPV.AutoSize = True
        Me.CRPV.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CRPV.Cursor = System.Windows.Forms.Cursors.Default
        Me.CRPV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CRPV.Location = New System.Drawing.Point(0, 0)
        Me.CRPV.Name = "CRPV"
        Me.CRPV.SelectionFormula = ""
        Me.CRPV.ShowGroupTreeButton = False
        Me.CRPV.ShowParameterPanelButton = False
        Me.CRPV.Size = New System.Drawing.Size(792, 551)
        Me.CRPV.TabIndex = 10
        Me.CRPV.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None
        Me.CRPV.ViewTimeSelectionFormula = ""
        '
        'frmImpressao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(792, 551)
        Me.Controls.Add(Me.CRPV)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmImpressao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Impressões"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CRPV As CrystalDecisions.Windows.Forms.CrystalReportViewer
End Class
