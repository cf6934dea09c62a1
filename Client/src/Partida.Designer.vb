<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Partida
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
        ParlarPartida = New TextBox()
        Publica = New CheckBox()
        Nom1 = New TextBox()
        Nom2 = New TextBox()
        Nom3 = New TextBox()
        Nom4 = New TextBox()
        Ma0 = New PictureBox()
        Ma1 = New PictureBox()
        Ma6 = New PictureBox()
        Ma7 = New PictureBox()
        Ma8 = New PictureBox()
        Ma11 = New PictureBox()
        Ma2 = New PictureBox()
        Ma3 = New PictureBox()
        Ma4 = New PictureBox()
        Ma5 = New PictureBox()
        Ma9 = New PictureBox()
        Ma10 = New PictureBox()
        Trumfo2 = New PictureBox()
        Trumfo1 = New PictureBox()
        Trumfo3 = New PictureBox()
        Trumfo0 = New PictureBox()
        Iniciar = New Button()
        GridUsers = New DataGridView()
        AfegirRobot = New Button()
        Trumfo4 = New PictureBox()
        Trumfo5 = New PictureBox()
        Trumfo6 = New PictureBox()
        Trumfo7 = New PictureBox()
        Trumfo8 = New PictureBox()
        Trumfo9 = New PictureBox()
        Trumfo10 = New PictureBox()
        Trumfo11 = New PictureBox()
        XatPartida = New RichTextBox()
        Taula_Pos2 = New PictureBox()
        Taula_Pos1 = New PictureBox()
        Taula_Pos3 = New PictureBox()
        Taula_Pos0 = New PictureBox()
        Tapete = New Panel()
        CType(Ma0, ComponentModel.ISupportInitialize).BeginInit()
        CType(Ma1, ComponentModel.ISupportInitialize).BeginInit()
        CType(Ma6, ComponentModel.ISupportInitialize).BeginInit()
        CType(Ma7, ComponentModel.ISupportInitialize).BeginInit()
        CType(Ma8, ComponentModel.ISupportInitialize).BeginInit()
        CType(Ma11, ComponentModel.ISupportInitialize).BeginInit()
        CType(Ma2, ComponentModel.ISupportInitialize).BeginInit()
        CType(Ma3, ComponentModel.ISupportInitialize).BeginInit()
        CType(Ma4, ComponentModel.ISupportInitialize).BeginInit()
        CType(Ma5, ComponentModel.ISupportInitialize).BeginInit()
        CType(Ma9, ComponentModel.ISupportInitialize).BeginInit()
        CType(Ma10, ComponentModel.ISupportInitialize).BeginInit()
        CType(Trumfo2, ComponentModel.ISupportInitialize).BeginInit()
        CType(Trumfo1, ComponentModel.ISupportInitialize).BeginInit()
        CType(Trumfo3, ComponentModel.ISupportInitialize).BeginInit()
        CType(Trumfo0, ComponentModel.ISupportInitialize).BeginInit()
        CType(GridUsers, ComponentModel.ISupportInitialize).BeginInit()
        CType(Trumfo4, ComponentModel.ISupportInitialize).BeginInit()
        CType(Trumfo5, ComponentModel.ISupportInitialize).BeginInit()
        CType(Trumfo6, ComponentModel.ISupportInitialize).BeginInit()
        CType(Trumfo7, ComponentModel.ISupportInitialize).BeginInit()
        CType(Trumfo8, ComponentModel.ISupportInitialize).BeginInit()
        CType(Trumfo9, ComponentModel.ISupportInitialize).BeginInit()
        CType(Trumfo10, ComponentModel.ISupportInitialize).BeginInit()
        CType(Trumfo11, ComponentModel.ISupportInitialize).BeginInit()
        CType(Taula_Pos2, ComponentModel.ISupportInitialize).BeginInit()
        CType(Taula_Pos1, ComponentModel.ISupportInitialize).BeginInit()
        CType(Taula_Pos3, ComponentModel.ISupportInitialize).BeginInit()
        CType(Taula_Pos0, ComponentModel.ISupportInitialize).BeginInit()
        Tapete.SuspendLayout()
        SuspendLayout()
        ' 
        ' ParlarPartida
        ' 
        ParlarPartida.Location = New Point(12, 733)
        ParlarPartida.Name = "ParlarPartida"
        ParlarPartida.Size = New Size(692, 27)
        ParlarPartida.TabIndex = 1
        ' 
        ' Publica
        ' 
        Publica.AutoSize = True
        Publica.Location = New Point(824, 342)
        Publica.Name = "Publica"
        Publica.Size = New Size(79, 24)
        Publica.TabIndex = 2
        Publica.Text = "Pública"
        Publica.UseVisualStyleBackColor = True
        ' 
        ' Nom1
        ' 
        Nom1.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Nom1.Location = New Point(307, 382)
        Nom1.Name = "Nom1"
        Nom1.Size = New Size(160, 27)
        Nom1.TabIndex = 3
        Nom1.TextAlign = HorizontalAlignment.Right
        ' 
        ' Nom2
        ' 
        Nom2.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Nom2.Location = New Point(608, 161)
        Nom2.Name = "Nom2"
        Nom2.Size = New Size(160, 27)
        Nom2.TabIndex = 4
        ' 
        ' Nom3
        ' 
        Nom3.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Nom3.Location = New Point(307, 8)
        Nom3.Name = "Nom3"
        Nom3.Size = New Size(160, 27)
        Nom3.TabIndex = 5
        Nom3.TextAlign = HorizontalAlignment.Right
        ' 
        ' Nom4
        ' 
        Nom4.Font = New Font("Segoe UI", 9F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        Nom4.Location = New Point(100, 161)
        Nom4.Name = "Nom4"
        Nom4.Size = New Size(160, 27)
        Nom4.TabIndex = 6
        Nom4.TextAlign = HorizontalAlignment.Right
        ' 
        ' Ma0
        ' 
        Ma0.Location = New Point(12, 481)
        Ma0.Name = "Ma0"
        Ma0.Size = New Size(75, 116)
        Ma0.TabIndex = 7
        Ma0.TabStop = False
        ' 
        ' Ma1
        ' 
        Ma1.Location = New Point(88, 471)
        Ma1.Name = "Ma1"
        Ma1.Size = New Size(75, 116)
        Ma1.TabIndex = 8
        Ma1.TabStop = False
        ' 
        ' Ma6
        ' 
        Ma6.Location = New Point(468, 431)
        Ma6.Name = "Ma6"
        Ma6.Size = New Size(75, 116)
        Ma6.TabIndex = 13
        Ma6.TabStop = False
        ' 
        ' Ma7
        ' 
        Ma7.Location = New Point(544, 441)
        Ma7.Name = "Ma7"
        Ma7.Size = New Size(75, 116)
        Ma7.TabIndex = 14
        Ma7.TabStop = False
        ' 
        ' Ma8
        ' 
        Ma8.Location = New Point(620, 451)
        Ma8.Name = "Ma8"
        Ma8.Size = New Size(75, 116)
        Ma8.TabIndex = 15
        Ma8.TabStop = False
        ' 
        ' Ma11
        ' 
        Ma11.Location = New Point(848, 481)
        Ma11.Name = "Ma11"
        Ma11.Size = New Size(75, 116)
        Ma11.TabIndex = 18
        Ma11.TabStop = False
        ' 
        ' Ma2
        ' 
        Ma2.Location = New Point(164, 461)
        Ma2.Name = "Ma2"
        Ma2.Size = New Size(75, 116)
        Ma2.TabIndex = 19
        Ma2.TabStop = False
        ' 
        ' Ma3
        ' 
        Ma3.Location = New Point(240, 451)
        Ma3.Name = "Ma3"
        Ma3.Size = New Size(75, 116)
        Ma3.TabIndex = 20
        Ma3.TabStop = False
        ' 
        ' Ma4
        ' 
        Ma4.Location = New Point(316, 441)
        Ma4.Name = "Ma4"
        Ma4.Size = New Size(75, 116)
        Ma4.TabIndex = 21
        Ma4.TabStop = False
        ' 
        ' Ma5
        ' 
        Ma5.Location = New Point(392, 431)
        Ma5.Name = "Ma5"
        Ma5.Size = New Size(75, 116)
        Ma5.TabIndex = 22
        Ma5.TabStop = False
        ' 
        ' Ma9
        ' 
        Ma9.Location = New Point(696, 461)
        Ma9.Name = "Ma9"
        Ma9.Size = New Size(75, 116)
        Ma9.TabIndex = 23
        Ma9.TabStop = False
        ' 
        ' Ma10
        ' 
        Ma10.Location = New Point(772, 471)
        Ma10.Name = "Ma10"
        Ma10.Size = New Size(75, 116)
        Ma10.TabIndex = 24
        Ma10.TabStop = False
        ' 
        ' Trumfo2
        ' 
        Trumfo2.Location = New Point(480, 8)
        Trumfo2.Name = "Trumfo2"
        Trumfo2.Size = New Size(30, 41)
        Trumfo2.TabIndex = 29
        Trumfo2.TabStop = False
        ' 
        ' Trumfo1
        ' 
        Trumfo1.Location = New Point(608, 194)
        Trumfo1.Name = "Trumfo1"
        Trumfo1.Size = New Size(30, 41)
        Trumfo1.TabIndex = 30
        Trumfo1.TabStop = False
        ' 
        ' Trumfo3
        ' 
        Trumfo3.Location = New Point(194, 194)
        Trumfo3.Name = "Trumfo3"
        Trumfo3.Size = New Size(30, 41)
        Trumfo3.TabIndex = 31
        Trumfo3.TabStop = False
        ' 
        ' Trumfo0
        ' 
        Trumfo0.Location = New Point(480, 382)
        Trumfo0.Name = "Trumfo0"
        Trumfo0.Size = New Size(30, 41)
        Trumfo0.TabIndex = 32
        Trumfo0.TabStop = False
        ' 
        ' Iniciar
        ' 
        Iniciar.Location = New Point(824, 405)
        Iniciar.Name = "Iniciar"
        Iniciar.Size = New Size(94, 32)
        Iniciar.TabIndex = 33
        Iniciar.Text = "Iniciar"
        Iniciar.UseVisualStyleBackColor = True
        Iniciar.Visible = False
        ' 
        ' GridUsers
        ' 
        GridUsers.AllowDrop = True
        GridUsers.AllowUserToAddRows = False
        GridUsers.AllowUserToDeleteRows = False
        GridUsers.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        GridUsers.BackgroundColor = SystemColors.Control
        GridUsers.CellBorderStyle = DataGridViewCellBorderStyle.None
        GridUsers.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        GridUsers.Location = New Point(777, 12)
        GridUsers.MultiSelect = False
        GridUsers.Name = "GridUsers"
        GridUsers.ReadOnly = True
        GridUsers.RowHeadersVisible = False
        GridUsers.RowHeadersWidth = 51
        GridUsers.ShowEditingIcon = False
        GridUsers.Size = New Size(154, 324)
        GridUsers.TabIndex = 34
        ' 
        ' AfegirRobot
        ' 
        AfegirRobot.Location = New Point(824, 372)
        AfegirRobot.Name = "AfegirRobot"
        AfegirRobot.Size = New Size(85, 32)
        AfegirRobot.TabIndex = 35
        AfegirRobot.Text = "+Robot"
        AfegirRobot.UseVisualStyleBackColor = True
        ' 
        ' Trumfo4
        ' 
        Trumfo4.Location = New Point(516, 382)
        Trumfo4.Name = "Trumfo4"
        Trumfo4.Size = New Size(30, 41)
        Trumfo4.TabIndex = 36
        Trumfo4.TabStop = False
        ' 
        ' Trumfo5
        ' 
        Trumfo5.Location = New Point(644, 194)
        Trumfo5.Name = "Trumfo5"
        Trumfo5.Size = New Size(30, 41)
        Trumfo5.TabIndex = 37
        Trumfo5.TabStop = False
        ' 
        ' Trumfo6
        ' 
        Trumfo6.Location = New Point(516, 8)
        Trumfo6.Name = "Trumfo6"
        Trumfo6.Size = New Size(30, 41)
        Trumfo6.TabIndex = 38
        Trumfo6.TabStop = False
        ' 
        ' Trumfo7
        ' 
        Trumfo7.Location = New Point(230, 194)
        Trumfo7.Name = "Trumfo7"
        Trumfo7.Size = New Size(30, 41)
        Trumfo7.TabIndex = 39
        Trumfo7.TabStop = False
        ' 
        ' Trumfo8
        ' 
        Trumfo8.Location = New Point(552, 382)
        Trumfo8.Name = "Trumfo8"
        Trumfo8.Size = New Size(20, 20)
        Trumfo8.TabIndex = 40
        Trumfo8.TabStop = False
        ' 
        ' Trumfo9
        ' 
        Trumfo9.Location = New Point(680, 194)
        Trumfo9.Name = "Trumfo9"
        Trumfo9.Size = New Size(20, 20)
        Trumfo9.TabIndex = 41
        Trumfo9.TabStop = False
        ' 
        ' Trumfo10
        ' 
        Trumfo10.Location = New Point(552, 8)
        Trumfo10.Name = "Trumfo10"
        Trumfo10.Size = New Size(20, 20)
        Trumfo10.TabIndex = 42
        Trumfo10.TabStop = False
        ' 
        ' Trumfo11
        ' 
        Trumfo11.Location = New Point(168, 194)
        Trumfo11.Name = "Trumfo11"
        Trumfo11.Size = New Size(20, 20)
        Trumfo11.TabIndex = 43
        Trumfo11.TabStop = False
        ' 
        ' XatPartida
        ' 
        XatPartida.Location = New Point(12, 623)
        XatPartida.Name = "XatPartida"
        XatPartida.ReadOnly = True
        XatPartida.Size = New Size(692, 104)
        XatPartida.TabIndex = 44
        XatPartida.Text = ""
        ' 
        ' Taula_Pos2
        ' 
        Taula_Pos2.BackColor = SystemColors.ControlLight
        Taula_Pos2.Location = New Point(130, 13)
        Taula_Pos2.Name = "Taula_Pos2"
        Taula_Pos2.Size = New Size(75, 116)
        Taula_Pos2.TabIndex = 25
        Taula_Pos2.TabStop = False
        ' 
        ' Taula_Pos1
        ' 
        Taula_Pos1.BackColor = SystemColors.ControlLight
        Taula_Pos1.Location = New Point(247, 107)
        Taula_Pos1.Name = "Taula_Pos1"
        Taula_Pos1.Size = New Size(75, 116)
        Taula_Pos1.TabIndex = 26
        Taula_Pos1.TabStop = False
        ' 
        ' Taula_Pos3
        ' 
        Taula_Pos3.BackColor = SystemColors.ControlLight
        Taula_Pos3.Location = New Point(13, 107)
        Taula_Pos3.Name = "Taula_Pos3"
        Taula_Pos3.Size = New Size(75, 116)
        Taula_Pos3.TabIndex = 28
        Taula_Pos3.TabStop = False
        ' 
        ' Taula_Pos0
        ' 
        Taula_Pos0.BackColor = SystemColors.ControlLight
        Taula_Pos0.Location = New Point(130, 206)
        Taula_Pos0.Name = "Taula_Pos0"
        Taula_Pos0.Size = New Size(75, 116)
        Taula_Pos0.TabIndex = 27
        Taula_Pos0.TabStop = False
        ' 
        ' Tapete
        ' 
        Tapete.Controls.Add(Taula_Pos0)
        Tapete.Controls.Add(Taula_Pos1)
        Tapete.Controls.Add(Taula_Pos3)
        Tapete.Controls.Add(Taula_Pos2)
        Tapete.Location = New Point(267, 41)
        Tapete.Name = "Tapete"
        Tapete.Size = New Size(335, 335)
        Tapete.TabIndex = 45
        ' 
        ' Partida
        ' 
        AutoScaleDimensions = New SizeF(8F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(943, 771)
        Controls.Add(Tapete)
        Controls.Add(Trumfo9)
        Controls.Add(XatPartida)
        Controls.Add(Trumfo8)
        Controls.Add(Trumfo11)
        Controls.Add(Trumfo4)
        Controls.Add(Trumfo10)
        Controls.Add(Nom1)
        Controls.Add(Trumfo0)
        Controls.Add(Trumfo7)
        Controls.Add(Trumfo6)
        Controls.Add(Trumfo5)
        Controls.Add(AfegirRobot)
        Controls.Add(GridUsers)
        Controls.Add(Iniciar)
        Controls.Add(Trumfo3)
        Controls.Add(Trumfo1)
        Controls.Add(Trumfo2)
        Controls.Add(Ma10)
        Controls.Add(Ma9)
        Controls.Add(Ma5)
        Controls.Add(Ma4)
        Controls.Add(Ma3)
        Controls.Add(Ma2)
        Controls.Add(Ma11)
        Controls.Add(Ma8)
        Controls.Add(Ma7)
        Controls.Add(Ma6)
        Controls.Add(Ma1)
        Controls.Add(Ma0)
        Controls.Add(Nom4)
        Controls.Add(Nom3)
        Controls.Add(Nom2)
        Controls.Add(Publica)
        Controls.Add(ParlarPartida)
        Name = "Partida"
        Text = "Partida"
        CType(Ma0, ComponentModel.ISupportInitialize).EndInit()
        CType(Ma1, ComponentModel.ISupportInitialize).EndInit()
        CType(Ma6, ComponentModel.ISupportInitialize).EndInit()
        CType(Ma7, ComponentModel.ISupportInitialize).EndInit()
        CType(Ma8, ComponentModel.ISupportInitialize).EndInit()
        CType(Ma11, ComponentModel.ISupportInitialize).EndInit()
        CType(Ma2, ComponentModel.ISupportInitialize).EndInit()
        CType(Ma3, ComponentModel.ISupportInitialize).EndInit()
        CType(Ma4, ComponentModel.ISupportInitialize).EndInit()
        CType(Ma5, ComponentModel.ISupportInitialize).EndInit()
        CType(Ma9, ComponentModel.ISupportInitialize).EndInit()
        CType(Ma10, ComponentModel.ISupportInitialize).EndInit()
        CType(Trumfo2, ComponentModel.ISupportInitialize).EndInit()
        CType(Trumfo1, ComponentModel.ISupportInitialize).EndInit()
        CType(Trumfo3, ComponentModel.ISupportInitialize).EndInit()
        CType(Trumfo0, ComponentModel.ISupportInitialize).EndInit()
        CType(GridUsers, ComponentModel.ISupportInitialize).EndInit()
        CType(Trumfo4, ComponentModel.ISupportInitialize).EndInit()
        CType(Trumfo5, ComponentModel.ISupportInitialize).EndInit()
        CType(Trumfo6, ComponentModel.ISupportInitialize).EndInit()
        CType(Trumfo7, ComponentModel.ISupportInitialize).EndInit()
        CType(Trumfo8, ComponentModel.ISupportInitialize).EndInit()
        CType(Trumfo9, ComponentModel.ISupportInitialize).EndInit()
        CType(Trumfo10, ComponentModel.ISupportInitialize).EndInit()
        CType(Trumfo11, ComponentModel.ISupportInitialize).EndInit()
        CType(Taula_Pos2, ComponentModel.ISupportInitialize).EndInit()
        CType(Taula_Pos1, ComponentModel.ISupportInitialize).EndInit()
        CType(Taula_Pos3, ComponentModel.ISupportInitialize).EndInit()
        CType(Taula_Pos0, ComponentModel.ISupportInitialize).EndInit()
        Tapete.ResumeLayout(False)
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents ParlarPartida As TextBox
    Friend WithEvents Publica As CheckBox
    Friend WithEvents Nom1 As TextBox
    Friend WithEvents Nom2 As TextBox
    Friend WithEvents Nom3 As TextBox
    Friend WithEvents Nom4 As TextBox
    Friend WithEvents Ma0 As PictureBox
    Friend WithEvents Ma1 As PictureBox
    Friend WithEvents Ma6 As PictureBox
    Friend WithEvents Ma7 As PictureBox
    Friend WithEvents Ma8 As PictureBox
    Friend WithEvents Ma11 As PictureBox
    Friend WithEvents Ma2 As PictureBox
    Friend WithEvents Ma3 As PictureBox
    Friend WithEvents Ma4 As PictureBox
    Friend WithEvents Ma5 As PictureBox
    Friend WithEvents Ma9 As PictureBox
    Friend WithEvents Ma10 As PictureBox
    Friend WithEvents Trumfo As PictureBox
    Friend WithEvents Trumfo4 As PictureBox
    Friend WithEvents Trumfo2 As PictureBox
    Friend WithEvents Trumfo1 As PictureBox
    Friend WithEvents Trumfo3 As PictureBox
    Friend WithEvents Trumfo0 As PictureBox
    Friend WithEvents Iniciar As Button
    Friend WithEvents GridUsers As DataGridView
    Friend WithEvents AfegirRobot As Button
    Friend WithEvents Trumfo6 As PictureBox
    Friend WithEvents Trumfo5 As PictureBox
    Friend WithEvents Trumfo7 As PictureBox
    Friend WithEvents Trumfo8 As PictureBox
    Friend WithEvents Trumfo9 As PictureBox
    Friend WithEvents Trumfo10 As PictureBox
    Friend WithEvents Trumfo11 As PictureBox
    Friend WithEvents XatPartida As RichTextBox
    Friend WithEvents Taula_Pos2 As PictureBox
    Friend WithEvents Taula_Pos1 As PictureBox
    Friend WithEvents Taula_Pos3 As PictureBox
    Friend WithEvents Taula_Pos0 As PictureBox
    Friend WithEvents Tapete As Panel
End Class
