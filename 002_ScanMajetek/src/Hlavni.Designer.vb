<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Hlavni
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Hlavni))
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.BDelNote = New System.Windows.Forms.Button()
        Me.BNaslouchat = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.BObnova = New System.Windows.Forms.Button()
        Me.PNastKom = New System.Windows.Forms.Panel()
        Me.LDBPath = New System.Windows.Forms.Label()
        Me.LPathSReader = New System.Windows.Forms.Label()
        Me.TBDBPath = New System.Windows.Forms.TextBox()
        Me.LPathSreaderNice = New System.Windows.Forms.Label()
        Me.GBKomunikace = New System.Windows.Forms.GroupBox()
        Me.RBDropBox = New System.Windows.Forms.RadioButton()
        Me.RBZar = New System.Windows.Forms.RadioButton()
        Me.BPathSReader = New System.Windows.Forms.Button()
        Me.BDelSabl = New System.Windows.Forms.Button()
        Me.BRenameSabl = New System.Windows.Forms.Button()
        Me.BKopieSabl = New System.Windows.Forms.Button()
        Me.BSave = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.CBSablona = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.BZasDoCtecky = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BZasPoh = New System.Windows.Forms.Button()
        Me.ChBAutomat = New System.Windows.Forms.CheckBox()
        Me.BExpData = New System.Windows.Forms.Button()
        Me.BKontrData = New System.Windows.Forms.Button()
        Me.BNacteniDat = New System.Windows.Forms.Button()
        Me.ChBCheckZar = New System.Windows.Forms.CheckBox()
        Me.ChBArchiv = New System.Windows.Forms.CheckBox()
        Me.GVData = New System.Windows.Forms.DataGridView()
        Me.ChBVolParam = New System.Windows.Forms.CheckBox()
        Me.PVolParam = New System.Windows.Forms.Panel()
        Me.TBVolParam2 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TBVolParam1 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FBD1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.BFirmy = New System.Windows.Forms.Button()
        Me.BKonec = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.BNastaveni = New System.Windows.Forms.Button()
        Me.Panel3.SuspendLayout()
        Me.PNastKom.SuspendLayout()
        Me.GBKomunikace.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.GVData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PVolParam.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.BackColor = System.Drawing.Color.Olive
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.BDelNote)
        Me.Panel3.Controls.Add(Me.BNaslouchat)
        Me.Panel3.Controls.Add(Me.Label10)
        Me.Panel3.Controls.Add(Me.BObnova)
        Me.Panel3.Location = New System.Drawing.Point(1070, 148)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(192, 110)
        Me.Panel3.TabIndex = 28
        Me.Panel3.TabStop = True
        '
        'BDelNote
        '
        Me.BDelNote.BackColor = System.Drawing.Color.PeachPuff
        Me.BDelNote.Location = New System.Drawing.Point(6, 47)
        Me.BDelNote.Name = "BDelNote"
        Me.BDelNote.Size = New System.Drawing.Size(176, 23)
        Me.BDelNote.TabIndex = 15
        Me.BDelNote.Text = "Vymazání interní poznámky"
        Me.BDelNote.UseVisualStyleBackColor = False
        '
        'BNaslouchat
        '
        Me.BNaslouchat.BackColor = System.Drawing.Color.GreenYellow
        Me.BNaslouchat.Location = New System.Drawing.Point(6, 76)
        Me.BNaslouchat.Name = "BNaslouchat"
        Me.BNaslouchat.Size = New System.Drawing.Size(176, 23)
        Me.BNaslouchat.TabIndex = 14
        Me.BNaslouchat.Text = "On-line sledování"
        Me.BNaslouchat.UseVisualStyleBackColor = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.SystemColors.Control
        Me.Label10.Location = New System.Drawing.Point(8, 2)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(68, 13)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "Další funkce"
        '
        'BObnova
        '
        Me.BObnova.Location = New System.Drawing.Point(5, 18)
        Me.BObnova.Name = "BObnova"
        Me.BObnova.Size = New System.Drawing.Size(177, 23)
        Me.BObnova.TabIndex = 13
        Me.BObnova.Text = "Obnova souboru z archivu"
        Me.BObnova.UseVisualStyleBackColor = True
        '
        'PNastKom
        '
        Me.PNastKom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PNastKom.BackColor = System.Drawing.Color.SteelBlue
        Me.PNastKom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PNastKom.Controls.Add(Me.LDBPath)
        Me.PNastKom.Controls.Add(Me.LPathSReader)
        Me.PNastKom.Controls.Add(Me.TBDBPath)
        Me.PNastKom.Controls.Add(Me.LPathSreaderNice)
        Me.PNastKom.Controls.Add(Me.GBKomunikace)
        Me.PNastKom.Controls.Add(Me.BPathSReader)
        Me.PNastKom.Controls.Add(Me.BDelSabl)
        Me.PNastKom.Controls.Add(Me.BRenameSabl)
        Me.PNastKom.Controls.Add(Me.BKopieSabl)
        Me.PNastKom.Controls.Add(Me.BSave)
        Me.PNastKom.Controls.Add(Me.Label8)
        Me.PNastKom.Controls.Add(Me.CBSablona)
        Me.PNastKom.Controls.Add(Me.Label7)
        Me.PNastKom.Location = New System.Drawing.Point(12, 524)
        Me.PNastKom.Name = "PNastKom"
        Me.PNastKom.Size = New System.Drawing.Size(1052, 129)
        Me.PNastKom.TabIndex = 29
        '
        'LDBPath
        '
        Me.LDBPath.AutoSize = True
        Me.LDBPath.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.LDBPath.Location = New System.Drawing.Point(371, 7)
        Me.LDBPath.Name = "LDBPath"
        Me.LDBPath.Size = New System.Drawing.Size(227, 13)
        Me.LDBPath.TabIndex = 38
        Me.LDBPath.Text = "Cesta do adresáře DropBox (bez podadresářů)"
        '
        'LPathSReader
        '
        Me.LPathSReader.AutoSize = True
        Me.LPathSReader.ForeColor = System.Drawing.Color.Gold
        Me.LPathSReader.Location = New System.Drawing.Point(7, 74)
        Me.LPathSReader.MaximumSize = New System.Drawing.Size(540, 14)
        Me.LPathSReader.Name = "LPathSReader"
        Me.LPathSReader.Size = New System.Drawing.Size(77, 13)
        Me.LPathSReader.TabIndex = 25
        Me.LPathSReader.Text = "LPathSReader"
        '
        'TBDBPath
        '
        Me.TBDBPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TBDBPath.Location = New System.Drawing.Point(371, 21)
        Me.TBDBPath.Name = "TBDBPath"
        Me.TBDBPath.Size = New System.Drawing.Size(593, 20)
        Me.TBDBPath.TabIndex = 36
        '
        'LPathSreaderNice
        '
        Me.LPathSreaderNice.AutoSize = True
        Me.LPathSreaderNice.ForeColor = System.Drawing.Color.GreenYellow
        Me.LPathSreaderNice.Location = New System.Drawing.Point(7, 58)
        Me.LPathSreaderNice.MaximumSize = New System.Drawing.Size(540, 14)
        Me.LPathSreaderNice.Name = "LPathSreaderNice"
        Me.LPathSreaderNice.Size = New System.Drawing.Size(94, 13)
        Me.LPathSreaderNice.TabIndex = 24
        Me.LPathSreaderNice.Text = "LPathSreaderNice"
        '
        'GBKomunikace
        '
        Me.GBKomunikace.Controls.Add(Me.RBDropBox)
        Me.GBKomunikace.Controls.Add(Me.RBZar)
        Me.GBKomunikace.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.GBKomunikace.Location = New System.Drawing.Point(136, 4)
        Me.GBKomunikace.Name = "GBKomunikace"
        Me.GBKomunikace.Size = New System.Drawing.Size(229, 37)
        Me.GBKomunikace.TabIndex = 37
        Me.GBKomunikace.TabStop = False
        Me.GBKomunikace.Text = "Typ komunikace"
        '
        'RBDropBox
        '
        Me.RBDropBox.AutoSize = True
        Me.RBDropBox.Location = New System.Drawing.Point(110, 14)
        Me.RBDropBox.Name = "RBDropBox"
        Me.RBDropBox.Size = New System.Drawing.Size(66, 17)
        Me.RBDropBox.TabIndex = 1
        Me.RBDropBox.TabStop = True
        Me.RBDropBox.Text = "DropBox"
        Me.RBDropBox.UseVisualStyleBackColor = True
        '
        'RBZar
        '
        Me.RBZar.AutoSize = True
        Me.RBZar.Location = New System.Drawing.Point(6, 14)
        Me.RBZar.Name = "RBZar"
        Me.RBZar.Size = New System.Drawing.Size(92, 17)
        Me.RBZar.TabIndex = 0
        Me.RBZar.TabStop = True
        Me.RBZar.Text = "Zařízení USB"
        Me.RBZar.UseVisualStyleBackColor = True
        '
        'BPathSReader
        '
        Me.BPathSReader.Location = New System.Drawing.Point(7, 90)
        Me.BPathSReader.Name = "BPathSReader"
        Me.BPathSReader.Size = New System.Drawing.Size(81, 23)
        Me.BPathSReader.TabIndex = 17
        Me.BPathSReader.Text = "Vyberte cestu"
        Me.BPathSReader.UseVisualStyleBackColor = True
        '
        'BDelSabl
        '
        Me.BDelSabl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BDelSabl.Location = New System.Drawing.Point(970, 58)
        Me.BDelSabl.Name = "BDelSabl"
        Me.BDelSabl.Size = New System.Drawing.Size(75, 23)
        Me.BDelSabl.TabIndex = 23
        Me.BDelSabl.Text = "Smazat"
        Me.BDelSabl.UseVisualStyleBackColor = True
        '
        'BRenameSabl
        '
        Me.BRenameSabl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BRenameSabl.Location = New System.Drawing.Point(970, 31)
        Me.BRenameSabl.Name = "BRenameSabl"
        Me.BRenameSabl.Size = New System.Drawing.Size(75, 23)
        Me.BRenameSabl.TabIndex = 22
        Me.BRenameSabl.Text = "Přejmenovat"
        Me.BRenameSabl.UseVisualStyleBackColor = True
        '
        'BKopieSabl
        '
        Me.BKopieSabl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BKopieSabl.Location = New System.Drawing.Point(970, 4)
        Me.BKopieSabl.Name = "BKopieSabl"
        Me.BKopieSabl.Size = New System.Drawing.Size(75, 23)
        Me.BKopieSabl.TabIndex = 21
        Me.BKopieSabl.Text = "Kopírovat"
        Me.BKopieSabl.UseVisualStyleBackColor = True
        Me.BKopieSabl.Visible = False
        '
        'BSave
        '
        Me.BSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BSave.Location = New System.Drawing.Point(970, 85)
        Me.BSave.Name = "BSave"
        Me.BSave.Size = New System.Drawing.Size(75, 23)
        Me.BSave.TabIndex = 20
        Me.BSave.Text = "Uložit"
        Me.BSave.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.SystemColors.Control
        Me.Label8.Location = New System.Drawing.Point(7, 44)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(358, 13)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "Cesta k datům v zařízení nebo v úložišti ( lze vybrat SMajetek nebo Data )"
        '
        'CBSablona
        '
        Me.CBSablona.FormattingEnabled = True
        Me.CBSablona.Location = New System.Drawing.Point(7, 18)
        Me.CBSablona.Name = "CBSablona"
        Me.CBSablona.Size = New System.Drawing.Size(121, 21)
        Me.CBSablona.TabIndex = 17
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.SystemColors.Control
        Me.Label7.Location = New System.Drawing.Point(7, 4)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(81, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Název zařízení"
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.SteelBlue
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.BZasDoCtecky)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.BZasPoh)
        Me.Panel2.Location = New System.Drawing.Point(1070, 42)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(192, 100)
        Me.Panel2.TabIndex = 25
        Me.Panel2.TabStop = True
        '
        'BZasDoCtecky
        '
        Me.BZasDoCtecky.Location = New System.Drawing.Point(4, 56)
        Me.BZasDoCtecky.Name = "BZasDoCtecky"
        Me.BZasDoCtecky.Size = New System.Drawing.Size(176, 23)
        Me.BZasDoCtecky.TabIndex = 14
        Me.BZasDoCtecky.Text = "Odeslání majetku do čtečky"
        Me.BZasDoCtecky.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.SystemColors.Control
        Me.Label2.Location = New System.Drawing.Point(8, 2)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(176, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Přenos seznamu majetku do čtečky"
        '
        'BZasPoh
        '
        Me.BZasPoh.Location = New System.Drawing.Point(4, 27)
        Me.BZasPoh.Name = "BZasPoh"
        Me.BZasPoh.Size = New System.Drawing.Size(177, 23)
        Me.BZasPoh.TabIndex = 13
        Me.BZasPoh.Text = "Import a příprava majetku"
        Me.BZasPoh.UseVisualStyleBackColor = True
        '
        'ChBAutomat
        '
        Me.ChBAutomat.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChBAutomat.AutoSize = True
        Me.ChBAutomat.Location = New System.Drawing.Point(1070, 264)
        Me.ChBAutomat.Margin = New System.Windows.Forms.Padding(3, 3, 3, 13)
        Me.ChBAutomat.Name = "ChBAutomat"
        Me.ChBAutomat.Size = New System.Drawing.Size(135, 17)
        Me.ChBAutomat.TabIndex = 22
        Me.ChBAutomat.Text = "Zpracovat automaticky"
        Me.ChBAutomat.UseVisualStyleBackColor = True
        '
        'BExpData
        '
        Me.BExpData.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BExpData.Location = New System.Drawing.Point(1148, 590)
        Me.BExpData.Name = "BExpData"
        Me.BExpData.Size = New System.Drawing.Size(114, 24)
        Me.BExpData.TabIndex = 20
        Me.BExpData.Text = "Odeslání dat"
        Me.BExpData.UseVisualStyleBackColor = True
        '
        'BKontrData
        '
        Me.BKontrData.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BKontrData.Location = New System.Drawing.Point(1148, 494)
        Me.BKontrData.Name = "BKontrData"
        Me.BKontrData.Size = New System.Drawing.Size(114, 24)
        Me.BKontrData.TabIndex = 19
        Me.BKontrData.Text = "Kontrola dat"
        Me.BKontrData.UseVisualStyleBackColor = True
        Me.BKontrData.Visible = False
        '
        'BNacteniDat
        '
        Me.BNacteniDat.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BNacteniDat.Location = New System.Drawing.Point(1148, 560)
        Me.BNacteniDat.Name = "BNacteniDat"
        Me.BNacteniDat.Size = New System.Drawing.Size(114, 24)
        Me.BNacteniDat.TabIndex = 18
        Me.BNacteniDat.Text = "Načtení dat"
        Me.BNacteniDat.UseVisualStyleBackColor = True
        '
        'ChBCheckZar
        '
        Me.ChBCheckZar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChBCheckZar.AutoSize = True
        Me.ChBCheckZar.Location = New System.Drawing.Point(1070, 320)
        Me.ChBCheckZar.Name = "ChBCheckZar"
        Me.ChBCheckZar.Size = New System.Drawing.Size(177, 17)
        Me.ChBCheckZar.TabIndex = 31
        Me.ChBCheckZar.Text = "Zpracovávat zařízení postupně"
        Me.ChBCheckZar.UseVisualStyleBackColor = True
        '
        'ChBArchiv
        '
        Me.ChBArchiv.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChBArchiv.AutoSize = True
        Me.ChBArchiv.Location = New System.Drawing.Point(1070, 297)
        Me.ChBArchiv.Name = "ChBArchiv"
        Me.ChBArchiv.Size = New System.Drawing.Size(192, 17)
        Me.ChBArchiv.TabIndex = 30
        Me.ChBArchiv.Text = "Přesouvat stažená data do archivu"
        Me.ChBArchiv.UseVisualStyleBackColor = True
        '
        'GVData
        '
        Me.GVData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GVData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GVData.Location = New System.Drawing.Point(12, 42)
        Me.GVData.Name = "GVData"
        Me.GVData.Size = New System.Drawing.Size(1052, 393)
        Me.GVData.TabIndex = 32
        '
        'ChBVolParam
        '
        Me.ChBVolParam.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChBVolParam.AutoSize = True
        Me.ChBVolParam.Location = New System.Drawing.Point(1070, 343)
        Me.ChBVolParam.Name = "ChBVolParam"
        Me.ChBVolParam.Size = New System.Drawing.Size(175, 17)
        Me.ChBVolParam.TabIndex = 34
        Me.ChBVolParam.Text = "Volitelné parametry ( pouze E1 )"
        Me.ChBVolParam.UseVisualStyleBackColor = True
        '
        'PVolParam
        '
        Me.PVolParam.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PVolParam.BackColor = System.Drawing.Color.SteelBlue
        Me.PVolParam.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PVolParam.Controls.Add(Me.TBVolParam2)
        Me.PVolParam.Controls.Add(Me.Label4)
        Me.PVolParam.Controls.Add(Me.TBVolParam1)
        Me.PVolParam.Controls.Add(Me.Label3)
        Me.PVolParam.Controls.Add(Me.Label1)
        Me.PVolParam.Location = New System.Drawing.Point(12, 438)
        Me.PVolParam.Name = "PVolParam"
        Me.PVolParam.Size = New System.Drawing.Size(1052, 86)
        Me.PVolParam.TabIndex = 35
        '
        'TBVolParam2
        '
        Me.TBVolParam2.Location = New System.Drawing.Point(490, 32)
        Me.TBVolParam2.Margin = New System.Windows.Forms.Padding(3, 10, 3, 3)
        Me.TBVolParam2.Name = "TBVolParam2"
        Me.TBVolParam2.Size = New System.Drawing.Size(100, 20)
        Me.TBVolParam2.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label4.Location = New System.Drawing.Point(284, 35)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(200, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Datum kontroly (nahrání do SW Pohoda)"
        '
        'TBVolParam1
        '
        Me.TBVolParam1.Location = New System.Drawing.Point(178, 32)
        Me.TBVolParam1.Margin = New System.Windows.Forms.Padding(3, 10, 3, 3)
        Me.TBVolParam1.Name = "TBVolParam1"
        Me.TBVolParam1.Size = New System.Drawing.Size(100, 20)
        Me.TBVolParam1.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label3.Location = New System.Drawing.Point(7, 35)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(165, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Kontrolu provedl (název zařízení)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.Location = New System.Drawing.Point(7, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(328, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Zadání názvů volitelných parametrů - jen pro Pohoda E1"
        '
        'BFirmy
        '
        Me.BFirmy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BFirmy.BackColor = System.Drawing.Color.LightCyan
        Me.BFirmy.Image = My.Resources.Resources.all_file_20px
        Me.BFirmy.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.BFirmy.Location = New System.Drawing.Point(868, 12)
        Me.BFirmy.Name = "BFirmy"
        Me.BFirmy.Size = New System.Drawing.Size(95, 24)
        Me.BFirmy.TabIndex = 36
        Me.BFirmy.Text = "Více firem"
        Me.BFirmy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BFirmy.UseVisualStyleBackColor = False
        '
        'BKonec
        '
        Me.BKonec.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BKonec.BackColor = System.Drawing.Color.PeachPuff
        Me.BKonec.Image = My.Resources.Resources.konec02
        Me.BKonec.Location = New System.Drawing.Point(1148, 630)
        Me.BKonec.Name = "BKonec"
        Me.BKonec.Size = New System.Drawing.Size(114, 23)
        Me.BKonec.TabIndex = 24
        Me.BKonec.Text = "Konec"
        Me.BKonec.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BKonec.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BKonec.UseVisualStyleBackColor = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.logo_draralio_30x60pix
        Me.PictureBox1.Location = New System.Drawing.Point(12, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(68, 33)
        Me.PictureBox1.TabIndex = 23
        Me.PictureBox1.TabStop = False
        '
        'BNastaveni
        '
        Me.BNastaveni.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BNastaveni.Image = My.Resources.Resources.kolo04
        Me.BNastaveni.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.BNastaveni.Location = New System.Drawing.Point(969, 12)
        Me.BNastaveni.Name = "BNastaveni"
        Me.BNastaveni.Size = New System.Drawing.Size(95, 24)
        Me.BNastaveni.TabIndex = 21
        Me.BNastaveni.Text = "Nastavení"
        Me.BNastaveni.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BNastaveni.UseVisualStyleBackColor = True
        '
        'Hlavni
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.ClientSize = New System.Drawing.Size(1274, 666)
        Me.Controls.Add(Me.BFirmy)
        Me.Controls.Add(Me.PVolParam)
        Me.Controls.Add(Me.ChBVolParam)
        Me.Controls.Add(Me.GVData)
        Me.Controls.Add(Me.ChBCheckZar)
        Me.Controls.Add(Me.ChBArchiv)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.PNastKom)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.BKonec)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ChBAutomat)
        Me.Controls.Add(Me.BExpData)
        Me.Controls.Add(Me.BKontrData)
        Me.Controls.Add(Me.BNastaveni)
        Me.Controls.Add(Me.BNacteniDat)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Hlavni"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "draraLio Scan majetek v2.1"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.PNastKom.ResumeLayout(False)
        Me.PNastKom.PerformLayout()
        Me.GBKomunikace.ResumeLayout(False)
        Me.GBKomunikace.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.GVData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PVolParam.ResumeLayout(False)
        Me.PVolParam.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel3 As Panel
    Friend WithEvents BNaslouchat As Button
    Friend WithEvents Label10 As Label
    Friend WithEvents BObnova As Button
    Friend WithEvents PNastKom As Panel
    Friend WithEvents LPathSReader As Label
    Friend WithEvents LPathSreaderNice As Label
    Friend WithEvents BPathSReader As Button
    Friend WithEvents BDelSabl As Button
    Friend WithEvents BRenameSabl As Button
    Friend WithEvents BKopieSabl As Button
    Friend WithEvents BSave As Button
    Friend WithEvents Label8 As Label
    Friend WithEvents CBSablona As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Panel2 As Panel
    Friend WithEvents BZasDoCtecky As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents BZasPoh As Button
    Friend WithEvents BKonec As Button
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents ChBAutomat As CheckBox
    Friend WithEvents BExpData As Button
    Friend WithEvents BKontrData As Button
    Friend WithEvents BNastaveni As Button
    Friend WithEvents BNacteniDat As Button
    Friend WithEvents ChBCheckZar As CheckBox
    Friend WithEvents ChBArchiv As CheckBox
    Friend WithEvents GVData As DataGridView
    Friend WithEvents ChBVolParam As CheckBox
    Friend WithEvents PVolParam As Panel
    Friend WithEvents TBVolParam1 As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents TBVolParam2 As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents LDBPath As Label
    Friend WithEvents TBDBPath As TextBox
    Friend WithEvents GBKomunikace As GroupBox
    Friend WithEvents RBDropBox As RadioButton
    Friend WithEvents RBZar As RadioButton
    Friend WithEvents FBD1 As FolderBrowserDialog
    Friend WithEvents BDelNote As Button
    Friend WithEvents BFirmy As Button

End Class
