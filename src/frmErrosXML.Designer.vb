<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmErrosXML
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmErrosXML))
        Me.cmdFechar = New System.Windows.Forms.Button()
        Me.cmdImp = New System.Windows.Forms.Button()
        Me.txtErros = New System.Windows.Forms.TextBox()
        Me.LBTotal = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cmdFechar
        '
        Me.cmdFechar.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdFechar.Image = CType(resources.GetObject("cmdFechar.Image"), System.Drawing.Image)
        Me.cmdFechar.Location = New System.Drawing.Point(659, 1)
        Me.cmdFechar.Name = "cmdFechar"
        Me.cmdFechar.Size = New System.Drawing.Size(17, 17)
        Me.cmdFechar.TabIndex = 147
        Me.cmdFechar.UseVisualStyleBackColor = True
        '
        'cmdImp
        '
        Me.cmdImp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdImp.Image = CType(resources.GetObject("cmdImp.Image"), System.Drawing.Image)
        Me.cmdImp.Location = New System.Drawing.Point(651, 401)
        Me.cmdImp.Name = "cmdImp"
        Me.cmdImp.Size = New System.Drawing.Size(24, 24)
        Me.cmdImp.TabIndex = 148
        Me.cmdImp.UseVisualStyleBackColor = True
        '
        'txtErros
        '
        Me.txtErros.Location = New System.Drawing.Point(2, 24)
        Me.txtErros.Multiline = True
        Me.txtErros.Name = "txtErros"
        Me.txtErros.ReadOnly = True
        Me.txtErros.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtErros.Size = New System.Drawing.Size(673, 371)
        Me.txtErros.TabIndex = 149
        '
        'LBTotal
        '
        Me.LBTotal.AutoSize = True
        Me.LBTotal.BackColor = System.Drawing.Color.Transparent
        Me.LBTotal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LBTotal.ForeColor = System.Drawing.Color.Red
        Me.LBTotal.Location = New System.Drawing.Point(0, 402)
        Me.LBTotal.Name = "LBTotal"
        Me.LBTotal.Size = New System.Drawing.Size(86, 13)
        Me.LBTotal.TabIndex = 150
        Me.LBTotal.Text = "Total de erros"
        '
        'frmErrosXML
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(149, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(677, 427)
        Me.ControlBox = False
        Me.Controls.Add(Me.LBTotal)
        Me.Controls.Add(Me.txtErros)
        Me.Controls.Add(Me.cmdImp)
        Me.Controls.Add(Me.cmdFechar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmErrosXML"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdFechar As System.Windows.Forms.Button
    Friend WithEvents cmdImp As System.Windows.Forms.Button
    Friend WithEvents txtErros As System.Windows.Forms.TextBox
    Friend WithEvents LBTotal As System.Windows.Forms.Label
End Class
