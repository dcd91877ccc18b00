Partial Class Ana
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.DGV1 = New System.Windows.Forms.DataGridView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.LinkLabel11 = New System.Windows.Forms.LinkLabel()
        Me.ESID = New System.Windows.Forms.TextBox()
        Me.SNQ = New System.Windows.Forms.TextBox()
        Me.LinkLabel10 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel9 = New System.Windows.Forms.LinkLabel()
        Me.ESN = New System.Windows.Forms.TextBox()
        Me.Kaydet = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.EPW = New System.Windows.Forms.TextBox()
        Me.EDB = New System.Windows.Forms.TextBox()
        Me.EUN = New System.Windows.Forms.TextBox()
        Me.EIP = New System.Windows.Forms.TextBox()
        Me.LinkLabel5 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel6 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel7 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel8 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.WPW = New System.Windows.Forms.TextBox()
        Me.WDB = New System.Windows.Forms.TextBox()
        Me.WUN = New System.Windows.Forms.TextBox()
        Me.WIP = New System.Windows.Forms.TextBox()
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel4 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Log_Sil = New System.Windows.Forms.Button()
        Me.Tablo_Olustur = New System.Windows.Forms.Button()
        Me.Tetik_Sil = New System.Windows.Forms.Button()
        Me.Senkron_Full_Aktar = New System.Windows.Forms.Button()
        Me.Tetik_Olustur = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1x = New System.Windows.Forms.Label()
        Me.Log_Bul = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PB1 = New System.Windows.Forms.ProgressBar()
        Me.ServisBD = New System.Windows.Forms.Button()
        Me.Kapat = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.DGV1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(737, 517)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.DGV1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(729, 491)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Sistem Durum Logları"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'DGV1
        '
        Me.DGV1.AllowUserToAddRows = False
        Me.DGV1.AllowUserToDeleteRows = False
        Me.DGV1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DGV1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV1.GridColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DGV1.Location = New System.Drawing.Point(3, 3)
        Me.DGV1.Name = "DGV1"
        Me.DGV1.ReadOnly = True
        Me.DGV1.Size = New System.Drawing.Size(723, 485)
        Me.DGV1.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Controls.Add(Me.Kaydet)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(729, 491)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Bağlantı Ayarları"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.LinkLabel11)
        Me.GroupBox3.Controls.Add(Me.ESID)
        Me.GroupBox3.Controls.Add(Me.SNQ)
        Me.GroupBox3.Controls.Add(Me.LinkLabel10)
        Me.GroupBox3.Controls.Add(Me.LinkLabel9)
        Me.GroupBox3.Controls.Add(Me.ESN)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 332)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(716, 109)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Genel Ayarlar"
        '
        'LinkLabel11
        '
        Me.LinkLabel11.AutoSize = True
        Me.LinkLabel11.LinkColor = System.Drawing.Color.Green
        Me.LinkLabel11.Location = New System.Drawing.Point(22, 64)
        Me.LinkLabel11.Name = "LinkLabel11"
        Me.LinkLabel11.Size = New System.Drawing.Size(91, 13)
        Me.LinkLabel11.TabIndex = 20
        Me.LinkLabel11.TabStop = True
        Me.LinkLabel11.Text = "Jet Shop Şube ID"
        '
        'ESID
        '
        Me.ESID.Location = New System.Drawing.Point(25, 80)
        Me.ESID.Name = "ESID"
        Me.ESID.Size = New System.Drawing.Size(273, 20)
        Me.ESID.TabIndex = 21
        '
        'SNQ
        '
        Me.SNQ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SNQ.Location = New System.Drawing.Point(329, 41)
        Me.SNQ.Name = "SNQ"
        Me.SNQ.Size = New System.Drawing.Size(359, 20)
        Me.SNQ.TabIndex = 19
        '
        'LinkLabel10
        '
        Me.LinkLabel10.AutoSize = True
        Me.LinkLabel10.LinkColor = System.Drawing.Color.Red
        Me.LinkLabel10.Location = New System.Drawing.Point(326, 25)
        Me.LinkLabel10.Name = "LinkLabel10"
        Me.LinkLabel10.Size = New System.Drawing.Size(178, 13)
        Me.LinkLabel10.TabIndex = 18
        Me.LinkLabel10.TabStop = True
        Me.LinkLabel10.Text = "Senkron Zamanı (Saniye) Min 10 sn."
        '
        'LinkLabel9
        '
        Me.LinkLabel9.AutoSize = True
        Me.LinkLabel9.LinkColor = System.Drawing.Color.Green
        Me.LinkLabel9.Location = New System.Drawing.Point(22, 25)
        Me.LinkLabel9.Name = "LinkLabel9"
        Me.LinkLabel9.Size = New System.Drawing.Size(102, 13)
        Me.LinkLabel9.TabIndex = 16
        Me.LinkLabel9.TabStop = True
        Me.LinkLabel9.Text = "Şirket No (001..999)"
        '
        'ESN
        '
        Me.ESN.Location = New System.Drawing.Point(25, 41)
        Me.ESN.Name = "ESN"
        Me.ESN.Size = New System.Drawing.Size(273, 20)
        Me.ESN.TabIndex = 17
        '
        'Kaydet
        '
        Me.Kaydet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Kaydet.Location = New System.Drawing.Point(7, 445)
        Me.Kaydet.Name = "Kaydet"
        Me.Kaydet.Size = New System.Drawing.Size(92, 36)
        Me.Kaydet.TabIndex = 2
        Me.Kaydet.Text = "Kaydet"
        Me.Kaydet.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.EPW)
        Me.GroupBox2.Controls.Add(Me.EDB)
        Me.GroupBox2.Controls.Add(Me.EUN)
        Me.GroupBox2.Controls.Add(Me.EIP)
        Me.GroupBox2.Controls.Add(Me.LinkLabel5)
        Me.GroupBox2.Controls.Add(Me.LinkLabel6)
        Me.GroupBox2.Controls.Add(Me.LinkLabel7)
        Me.GroupBox2.Controls.Add(Me.LinkLabel8)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 179)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(716, 139)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "E-Yaz T-Set_ML Bağlantı Bilgileri"
        '
        'EPW
        '
        Me.EPW.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EPW.Location = New System.Drawing.Point(332, 100)
        Me.EPW.Name = "EPW"
        Me.EPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.EPW.Size = New System.Drawing.Size(359, 20)
        Me.EPW.TabIndex = 15
        '
        'EDB
        '
        Me.EDB.Location = New System.Drawing.Point(28, 100)
        Me.EDB.Name = "EDB"
        Me.EDB.Size = New System.Drawing.Size(273, 20)
        Me.EDB.TabIndex = 14
        '
        'EUN
        '
        Me.EUN.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EUN.Location = New System.Drawing.Point(332, 46)
        Me.EUN.Name = "EUN"
        Me.EUN.Size = New System.Drawing.Size(359, 20)
        Me.EUN.TabIndex = 13
        '
        'EIP
        '
        Me.EIP.Location = New System.Drawing.Point(28, 46)
        Me.EIP.Name = "EIP"
        Me.EIP.Size = New System.Drawing.Size(273, 20)
        Me.EIP.TabIndex = 12
        '
        'LinkLabel5
        '
        Me.LinkLabel5.AutoSize = True
        Me.LinkLabel5.LinkColor = System.Drawing.Color.Green
        Me.LinkLabel5.Location = New System.Drawing.Point(329, 84)
        Me.LinkLabel5.Name = "LinkLabel5"
        Me.LinkLabel5.Size = New System.Drawing.Size(136, 13)
        Me.LinkLabel5.TabIndex = 11
        Me.LinkLabel5.TabStop = True
        Me.LinkLabel5.Text = "SQL Server User Password"
        '
        'LinkLabel6
        '
        Me.LinkLabel6.AutoSize = True
        Me.LinkLabel6.LinkColor = System.Drawing.Color.Green
        Me.LinkLabel6.Location = New System.Drawing.Point(329, 30)
        Me.LinkLabel6.Name = "LinkLabel6"
        Me.LinkLabel6.Size = New System.Drawing.Size(118, 13)
        Me.LinkLabel6.TabIndex = 10
        Me.LinkLabel6.TabStop = True
        Me.LinkLabel6.Text = "SQL Server User Name"
        '
        'LinkLabel7
        '
        Me.LinkLabel7.AutoSize = True
        Me.LinkLabel7.LinkColor = System.Drawing.Color.Green
        Me.LinkLabel7.Location = New System.Drawing.Point(25, 84)
        Me.LinkLabel7.Name = "LinkLabel7"
        Me.LinkLabel7.Size = New System.Drawing.Size(130, 13)
        Me.LinkLabel7.TabIndex = 9
        Me.LinkLabel7.TabStop = True
        Me.LinkLabel7.Text = "SQL Server DataBase Adı"
        '
        'LinkLabel8
        '
        Me.LinkLabel8.AutoSize = True
        Me.LinkLabel8.LinkColor = System.Drawing.Color.Green
        Me.LinkLabel8.Location = New System.Drawing.Point(25, 30)
        Me.LinkLabel8.Name = "LinkLabel8"
        Me.LinkLabel8.Size = New System.Drawing.Size(107, 13)
        Me.LinkLabel8.TabIndex = 8
        Me.LinkLabel8.TabStop = True
        Me.LinkLabel8.Text = "SQL Server IP Adresi"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.WPW)
        Me.GroupBox1.Controls.Add(Me.WDB)
        Me.GroupBox1.Controls.Add(Me.WUN)
        Me.GroupBox1.Controls.Add(Me.WIP)
        Me.GroupBox1.Controls.Add(Me.LinkLabel3)
        Me.GroupBox1.Controls.Add(Me.LinkLabel4)
        Me.GroupBox1.Controls.Add(Me.LinkLabel2)
        Me.GroupBox1.Controls.Add(Me.LinkLabel1)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(716, 150)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "JetShop Bağlantı Bilgileri"
        '
        'WPW
        '
        Me.WPW.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WPW.Location = New System.Drawing.Point(328, 106)
        Me.WPW.Name = "WPW"
        Me.WPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.WPW.Size = New System.Drawing.Size(359, 20)
        Me.WPW.TabIndex = 7
        '
        'WDB
        '
        Me.WDB.Location = New System.Drawing.Point(24, 106)
        Me.WDB.Name = "WDB"
        Me.WDB.Size = New System.Drawing.Size(273, 20)
        Me.WDB.TabIndex = 6
        '
        'WUN
        '
        Me.WUN.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WUN.Location = New System.Drawing.Point(328, 52)
        Me.WUN.Name = "WUN"
        Me.WUN.Size = New System.Drawing.Size(359, 20)
        Me.WUN.TabIndex = 5
        '
        'WIP
        '
        Me.WIP.Location = New System.Drawing.Point(24, 52)
        Me.WIP.Name = "WIP"
        Me.WIP.Size = New System.Drawing.Size(273, 20)
        Me.WIP.TabIndex = 4
        '
        'LinkLabel3
        '
        Me.LinkLabel3.AutoSize = True
        Me.LinkLabel3.Location = New System.Drawing.Point(325, 90)
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.Size = New System.Drawing.Size(136, 13)
        Me.LinkLabel3.TabIndex = 3
        Me.LinkLabel3.TabStop = True
        Me.LinkLabel3.Text = "SQL Server User Password"
        '
        'LinkLabel4
        '
        Me.LinkLabel4.AutoSize = True
        Me.LinkLabel4.Location = New System.Drawing.Point(325, 36)
        Me.LinkLabel4.Name = "LinkLabel4"
        Me.LinkLabel4.Size = New System.Drawing.Size(118, 13)
        Me.LinkLabel4.TabIndex = 2
        Me.LinkLabel4.TabStop = True
        Me.LinkLabel4.Text = "SQL Server User Name"
        '
        'LinkLabel2
        '
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Location = New System.Drawing.Point(21, 90)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(130, 13)
        Me.LinkLabel2.TabIndex = 1
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "SQL Server DataBase Adı"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(21, 36)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(107, 13)
        Me.LinkLabel1.TabIndex = 0
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "SQL Server IP Adresi"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Log_Sil)
        Me.TabPage3.Controls.Add(Me.Tablo_Olustur)
        Me.TabPage3.Controls.Add(Me.Tetik_Sil)
        Me.TabPage3.Controls.Add(Me.Senkron_Full_Aktar)
        Me.TabPage3.Controls.Add(Me.Tetik_Olustur)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(729, 491)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Kurulum Ayarları"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Log_Sil
        '
        Me.Log_Sil.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Log_Sil.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Log_Sil.Location = New System.Drawing.Point(45, 276)
        Me.Log_Sil.Name = "Log_Sil"
        Me.Log_Sil.Size = New System.Drawing.Size(647, 48)
        Me.Log_Sil.TabIndex = 8
        Me.Log_Sil.Text = "Logları Temizle"
        Me.Log_Sil.UseVisualStyleBackColor = True
        '
        'Tablo_Olustur
        '
        Me.Tablo_Olustur.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tablo_Olustur.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Tablo_Olustur.Location = New System.Drawing.Point(45, 52)
        Me.Tablo_Olustur.Name = "Tablo_Olustur"
        Me.Tablo_Olustur.Size = New System.Drawing.Size(647, 48)
        Me.Tablo_Olustur.TabIndex = 7
        Me.Tablo_Olustur.Text = "Yönetim Tablolarını Oluştur"
        Me.Tablo_Olustur.UseVisualStyleBackColor = True
        '
        'Tetik_Sil
        '
        Me.Tetik_Sil.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tetik_Sil.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Tetik_Sil.Location = New System.Drawing.Point(45, 222)
        Me.Tetik_Sil.Name = "Tetik_Sil"
        Me.Tetik_Sil.Size = New System.Drawing.Size(647, 48)
        Me.Tetik_Sil.TabIndex = 6
        Me.Tetik_Sil.Text = "Tablo Tetiklerini Sil"
        Me.Tetik_Sil.UseVisualStyleBackColor = True
        '
        'Senkron_Full_Aktar
        '
        Me.Senkron_Full_Aktar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Senkron_Full_Aktar.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.Senkron_Full_Aktar.Location = New System.Drawing.Point(45, 340)
        Me.Senkron_Full_Aktar.Name = "Senkron_Full_Aktar"
        Me.Senkron_Full_Aktar.Size = New System.Drawing.Size(647, 36)
        Me.Senkron_Full_Aktar.TabIndex = 5
        Me.Senkron_Full_Aktar.Text = "Tüm Bilgileri Aktar"
        Me.Senkron_Full_Aktar.UseVisualStyleBackColor = True
        '
        'Tetik_Olustur
        '
        Me.Tetik_Olustur.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tetik_Olustur.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Tetik_Olustur.Location = New System.Drawing.Point(45, 170)
        Me.Tetik_Olustur.Name = "Tetik_Olustur"
        Me.Tetik_Olustur.Size = New System.Drawing.Size(647, 48)
        Me.Tetik_Olustur.TabIndex = 4
        Me.Tetik_Olustur.Text = "Tablo Tetiklerini Oluştur"
        Me.Tetik_Olustur.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1x)
        Me.Panel1.Controls.Add(Me.Log_Bul)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(739, 41)
        Me.Panel1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(102, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 20)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "DURUYOR"
        '
        'Label1x
        '
        Me.Label1x.AutoSize = True
        Me.Label1x.Location = New System.Drawing.Point(11, 11)
        Me.Label1x.Name = "Label1x"
        Me.Label1x.Size = New System.Drawing.Size(85, 13)
        Me.Label1x.TabIndex = 2
        Me.Label1x.Text = "Servis Durumu : "
        '
        'Log_Bul
        '
        Me.Log_Bul.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Log_Bul.Location = New System.Drawing.Point(632, 4)
        Me.Log_Bul.Name = "Log_Bul"
        Me.Log_Bul.Size = New System.Drawing.Size(102, 31)
        Me.Log_Bul.TabIndex = 1
        Me.Log_Bul.Text = "Log Bul (Son 200)"
        Me.Log_Bul.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Controls.Add(Me.PB1)
        Me.Panel3.Controls.Add(Me.ServisBD)
        Me.Panel3.Controls.Add(Me.Kapat)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 560)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(739, 45)
        Me.Panel3.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Location = New System.Drawing.Point(215, 2)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(322, 21)
        Me.Label1.TabIndex = 87
        Me.Label1.Text = "..."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(109, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 13)
        Me.Label3.TabIndex = 86
        Me.Label3.Text = "Devam Eden İşlem"
        '
        'PB1
        '
        Me.PB1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PB1.Location = New System.Drawing.Point(215, 24)
        Me.PB1.Name = "PB1"
        Me.PB1.Size = New System.Drawing.Size(322, 16)
        Me.PB1.TabIndex = 85
        '
        'ServisBD
        '
        Me.ServisBD.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ServisBD.Location = New System.Drawing.Point(11, 4)
        Me.ServisBD.Name = "ServisBD"
        Me.ServisBD.Size = New System.Drawing.Size(92, 36)
        Me.ServisBD.TabIndex = 3
        Me.ServisBD.Text = "Servisi ÇALIŞTIR"
        Me.ServisBD.UseVisualStyleBackColor = True
        '
        'Kapat
        '
        Me.Kapat.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Kapat.Location = New System.Drawing.Point(632, 4)
        Me.Kapat.Name = "Kapat"
        Me.Kapat.Size = New System.Drawing.Size(102, 36)
        Me.Kapat.TabIndex = 0
        Me.Kapat.Text = "Kapat"
        Me.Kapat.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.TabControl1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 41)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(739, 519)
        Me.Panel2.TabIndex = 4
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 10000
        '
        'Ana
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(739, 605)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "Ana"
        Me.Text = "JetShop Transfer  E-Yaz Ticari Set<--> JetShop   Versiyon : 2.2.1.1"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.DGV1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
