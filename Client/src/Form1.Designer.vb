<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Button1 = New Button()
        Crear = New Button()
        Obligada = New CheckBox()
        Campionat = New CheckBox()
        C_desc = New Label()
        XatGeneral = New RichTextBox()
        ParlarGeneral = New TextBox()
        GridUsers = New DataGridView()
        GridGames = New DataGridView()
        CType(GridUsers, ComponentModel.ISupportInitialize).BeginInit()
        CType(GridGames, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' Button1
        ' 
        Button1.Location = New Point(12, 12)
        Button1.Name = "Button1"
        Button1.Size = New Size(90, 23)
        Button1.TabIndex = 0
        Button1.Text = "Connecta"
        Button1.UseVisualStyleBackColor = True
        ' 
        ' Crear
        ' 
        Crear.Location = New Point(108, 12)
        Crear.Name = "Crear"
        Crear.Size = New Size(75, 23)
        Crear.TabIndex = 1
        Crear.Text = "Crear"
        Crear.UseVisualStyleBackColor = True
        Crear.Visible = False
        ' 
        ' Obligada
        ' 
        Obligada.AutoSize = True
        Obligada.Location = New Point(189, 16)
        Obligada.Name = "Obligada"
        Obligada.Size = New Size(67, 17)
        Obligada.TabIndex = 2
        Obligada.Text = "Obligada"
        Obligada.UseVisualStyleBackColor = True
        ' 
        ' Campionat
        ' 
        Campionat.AutoSize = True
        Campionat.Location = New Point(262, 16)
        Campionat.Name = "Campionat"
        Campionat.Size = New Size(76, 17)
        Campionat.TabIndex = 3
        Campionat.Text = "Campionat"
        Campionat.UseVisualStyleBackColor = True
        Campionat.Visible = False
        ' 
        ' C_desc
        ' 
        C_desc.AutoSize = True
        C_desc.Location = New Point(344, 17)
        C_desc.Name = "C_desc"
        C_desc.Size = New Size(0, 13)
        C_desc.TabIndex = 4
        ' 
        ' XatGeneral
        ' 
        XatGeneral.Location = New Point(12, 41)
        XatGeneral.Name = "XatGeneral"
        XatGeneral.ReadOnly = True
        XatGeneral.Size = New Size(400, 340)
        XatGeneral.TabIndex = 5
        XatGeneral.Text = ""
        ' 
        ' ParlarGeneral
        ' 
        ParlarGeneral.Location = New Point(12, 387)
        ParlarGeneral.Name = "ParlarGeneral"
        ParlarGeneral.Size = New Size(400, 20)
        ParlarGeneral.TabIndex = 6
        ParlarGeneral.Visible = False
        ' 
        ' GridUsers
        ' 
        GridUsers.AllowUserToAddRows = False
        GridUsers.AllowUserToDeleteRows = False
        GridUsers.BackgroundColor = SystemColors.Control
        GridUsers.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        GridUsers.Location = New Point(418, 41)
        GridUsers.MultiSelect = False
        GridUsers.Name = "GridUsers"
        GridUsers.ReadOnly = True
        GridUsers.RowHeadersVisible = False
        GridUsers.Size = New Size(150, 366)
        GridUsers.TabIndex = 7
        ' 
        ' GridGames
        ' 
        GridGames.AllowUserToAddRows = False
        GridGames.AllowUserToDeleteRows = False
        GridGames.BackgroundColor = SystemColors.Control
        GridGames.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        GridGames.Location = New Point(574, 41)
        GridGames.MultiSelect = False
        GridGames.Name = "GridGames"
        GridGames.ReadOnly = True
        GridGames.RowHeadersVisible = False
        GridGames.Size = New Size(240, 366)
        GridGames.TabIndex = 8
        ' 
        ' Form1
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(826, 419)
        Controls.Add(GridGames)
        Controls.Add(GridUsers)
        Controls.Add(ParlarGeneral)
        Controls.Add(XatGeneral)
        Controls.Add(C_desc)
        Controls.Add(Campionat)
        Controls.Add(Obligada)
        Controls.Add(Crear)
        Controls.Add(Button1)
        Name = "Form1"
        Text = "Botifarra"
        CType(GridUsers, ComponentModel.ISupportInitialize).EndInit()
        CType(GridGames, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents Button1 As Button
    Friend WithEvents Crear As Button
    Friend WithEvents Obligada As CheckBox
    Friend WithEvents Campionat As CheckBox
    Friend WithEvents C_desc As Label
    Friend WithEvents XatGeneral As RichTextBox
    Friend WithEvents ParlarGeneral As TextBox
    Friend WithEvents GridUsers As DataGridView
    Friend WithEvents GridGames As DataGridView
End Class
