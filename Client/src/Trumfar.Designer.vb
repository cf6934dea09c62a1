<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Trumfar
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
        Me.CardPicture0 = New System.Windows.Forms.PictureBox()
        Me.CardPicture1 = New System.Windows.Forms.PictureBox()
        Me.CardPicture2 = New System.Windows.Forms.PictureBox()
        Me.CardPicture3 = New System.Windows.Forms.PictureBox()
        Me.CardPicture4 = New System.Windows.Forms.PictureBox()
        Me.CardPicture5 = New System.Windows.Forms.PictureBox()
        CType(Me.CardPicture0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CardPicture1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CardPicture2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CardPicture3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CardPicture4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CardPicture5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CardPicture0
        '
        Me.CardPicture0.BackColor = System.Drawing.SystemColors.ControlLight
        Me.CardPicture0.Location = New System.Drawing.Point(12, 12)
        Me.CardPicture0.Name = "Trumfar_0"
        Me.CardPicture0.Size = New System.Drawing.Size(75, 116)
        Me.CardPicture0.TabIndex = 26
        Me.CardPicture0.TabStop = False
        '
        'CardPicture1
        '
        Me.CardPicture1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.CardPicture1.Location = New System.Drawing.Point(104, 12)
        Me.CardPicture1.Name = "Trumfar_1"
        Me.CardPicture1.Size = New System.Drawing.Size(75, 116)
        Me.CardPicture1.TabIndex = 27
        Me.CardPicture1.TabStop = False
        '
        'CardPicture2
        '
        Me.CardPicture2.BackColor = System.Drawing.SystemColors.ControlLight
        Me.CardPicture2.Location = New System.Drawing.Point(197, 12)
        Me.CardPicture2.Name = "Trumfar_2"
        Me.CardPicture2.Size = New System.Drawing.Size(75, 116)
        Me.CardPicture2.TabIndex = 28
        Me.CardPicture2.TabStop = False
        '
        'CardPicture3
        '
        Me.CardPicture3.BackColor = System.Drawing.SystemColors.ControlLight
        Me.CardPicture3.Location = New System.Drawing.Point(295, 12)
        Me.CardPicture3.Name = "Trumfar_3"
        Me.CardPicture3.Size = New System.Drawing.Size(75, 116)
        Me.CardPicture3.TabIndex = 29
        Me.CardPicture3.TabStop = False
        '
        'CardPicture4
        '
        Me.CardPicture4.BackColor = System.Drawing.SystemColors.ControlLight
        Me.CardPicture4.Location = New System.Drawing.Point(390, 12)
        Me.CardPicture4.Name = "Trumfar_4"
        Me.CardPicture4.Size = New System.Drawing.Size(75, 116)
        Me.CardPicture4.TabIndex = 30
        Me.CardPicture4.TabStop = False
        '
        'CardPicture5
        '
        Me.CardPicture5.BackColor = System.Drawing.SystemColors.ControlLight
        Me.CardPicture5.Location = New System.Drawing.Point(487, 12)
        Me.CardPicture5.Name = "Trumfar_5"
        Me.CardPicture5.Size = New System.Drawing.Size(75, 116)
        Me.CardPicture5.TabIndex = 31
        Me.CardPicture5.TabStop = False
        '
        'Trumfar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(578, 143)
        Me.Controls.Add(Me.CardPicture5)
        Me.Controls.Add(Me.CardPicture4)
        Me.Controls.Add(Me.CardPicture3)
        Me.Controls.Add(Me.CardPicture2)
        Me.Controls.Add(Me.CardPicture1)
        Me.Controls.Add(Me.CardPicture0)
        Me.Name = "Trumfar"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Trumfar"
        CType(Me.CardPicture0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CardPicture1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CardPicture2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CardPicture3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CardPicture4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CardPicture5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CardPicture0 As PictureBox
    Friend WithEvents CardPicture1 As PictureBox
    Friend WithEvents CardPicture2 As PictureBox
    Friend WithEvents CardPicture3 As PictureBox
    Friend WithEvents CardPicture4 As PictureBox
    Friend WithEvents CardPicture5 As PictureBox
End Class
