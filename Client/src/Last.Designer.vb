<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Last
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Last3 = New System.Windows.Forms.PictureBox()
        Me.Last2 = New System.Windows.Forms.PictureBox()
        Me.Last0 = New System.Windows.Forms.PictureBox()
        Me.Last1 = New System.Windows.Forms.PictureBox()
        Me.Ells = New System.Windows.Forms.ListBox()
        Me.Nos = New System.Windows.Forms.ListBox()
        CType(Me.Last3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Last2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Last0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Last1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Last3
        '
        Me.Last3.Location = New System.Drawing.Point(12, 104)
        Me.Last3.Name = "Last3"
        Me.Last3.Size = New System.Drawing.Size(75, 116)
        Me.Last3.TabIndex = 29
        Me.Last3.TabStop = False
        '
        'Last2
        '
        Me.Last2.Location = New System.Drawing.Point(93, 16)
        Me.Last2.Name = "Last2"
        Me.Last2.Size = New System.Drawing.Size(75, 116)
        Me.Last2.TabIndex = 30
        Me.Last2.TabStop = False
        '
        'Last0
        '
        Me.Last0.Location = New System.Drawing.Point(93, 194)
        Me.Last0.Name = "Last0"
        Me.Last0.Size = New System.Drawing.Size(75, 116)
        Me.Last0.TabIndex = 31
        Me.Last0.TabStop = False
        '
        'Last1
        '
        Me.Last1.Location = New System.Drawing.Point(174, 104)
        Me.Last1.Name = "Last1"
        Me.Last1.Size = New System.Drawing.Size(75, 116)
        Me.Last1.TabIndex = 32
        Me.Last1.TabStop = False
        '
        'Ells
        '
        Me.Ells.BackColor = System.Drawing.SystemColors.Control
        Me.Ells.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Ells.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ells.FormattingEnabled = True
        Me.Ells.Location = New System.Drawing.Point(269, 8)
        Me.Ells.Name = "Ells"
        Me.Ells.Size = New System.Drawing.Size(70, 288)
        Me.Ells.TabIndex = 33
        '
        'Nos
        '
        Me.Nos.BackColor = System.Drawing.SystemColors.Control
        Me.Nos.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Nos.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Nos.FormattingEnabled = True
        Me.Nos.Location = New System.Drawing.Point(347, 8)
        Me.Nos.Name = "Nos"
        Me.Nos.Size = New System.Drawing.Size(70, 288)
        Me.Nos.TabIndex = 34
        '
        'Last
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(426, 318)
        Me.Controls.Add(Me.Nos)
        Me.Controls.Add(Me.Ells)
        Me.Controls.Add(Me.Last1)
        Me.Controls.Add(Me.Last0)
        Me.Controls.Add(Me.Last2)
        Me.Controls.Add(Me.Last3)
        Me.Name = "Last"
        Me.ShowInTaskbar = False
        Me.Text = "Last"
        CType(Me.Last3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Last2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Last0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Last1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Last3 As PictureBox
    Friend WithEvents Last2 As PictureBox
    Friend WithEvents Last0 As PictureBox
    Friend WithEvents Last1 As PictureBox
    Friend WithEvents Ells As ListBox
    Friend WithEvents Nos As ListBox
End Class
