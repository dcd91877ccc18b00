<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class bilgi
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents BASLIK As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents BHAYIR As DevExpress.XtraEditors.SimpleButton
    Public WithEvents BTAMAM As DevExpress.XtraEditors.SimpleButton
    Public WithEvents BEVET As DevExpress.XtraEditors.SimpleButton
    Public WithEvents METIN As lannolix.TransRichText
    Public WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(bilgi))
        Me.BASLIK = New System.Windows.Forms.Label()
        Me.BHAYIR = New DevExpress.XtraEditors.SimpleButton()
        Me.BTAMAM = New DevExpress.XtraEditors.SimpleButton()
        Me.BEVET = New DevExpress.XtraEditors.SimpleButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.METIN = New lannolix.TransRichText()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BASLIK
        '
        Me.BASLIK.BackColor = System.Drawing.Color.Transparent
        Me.BASLIK.Font = New System.Drawing.Font("Calibri", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.BASLIK.ForeColor = System.Drawing.Color.Black
        Me.BASLIK.Location = New System.Drawing.Point(4, 3)
        Me.BASLIK.Name = "BASLIK"
        Me.BASLIK.Size = New System.Drawing.Size(469, 33)
        Me.BASLIK.TabIndex = 5
        Me.BASLIK.Text = "<Başlık>"
        Me.BASLIK.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'BHAYIR
        '
        Me.BHAYIR.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.BHAYIR.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.BHAYIR.Appearance.ForeColor = System.Drawing.Color.Red
        Me.BHAYIR.Appearance.Options.UseFont = True
        Me.BHAYIR.Appearance.Options.UseForeColor = True
        Me.BHAYIR.Cursor = System.Windows.Forms.Cursors.Hand
        Me.BHAYIR.Image = CType(resources.GetObject("BHAYIR.Image"), System.Drawing.Image)
        Me.BHAYIR.Location = New System.Drawing.Point(308, 8)
        Me.BHAYIR.LookAndFeel.SkinName = "Lilian"
        Me.BHAYIR.LookAndFeel.UseDefaultLookAndFeel = False
        Me.BHAYIR.Name = "BHAYIR"
        Me.BHAYIR.Size = New System.Drawing.Size(134, 42)
        Me.BHAYIR.TabIndex = 2
        Me.BHAYIR.Text = "&Hayır"
        '
        'BTAMAM
        '
        Me.BTAMAM.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.BTAMAM.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.BTAMAM.Appearance.ForeColor = System.Drawing.Color.Black
        Me.BTAMAM.Appearance.Options.UseFont = True
        Me.BTAMAM.Appearance.Options.UseForeColor = True
        Me.BTAMAM.Cursor = System.Windows.Forms.Cursors.Hand
        Me.BTAMAM.Image = CType(resources.GetObject("BTAMAM.Image"), System.Drawing.Image)
        Me.BTAMAM.Location = New System.Drawing.Point(170, 8)
        Me.BTAMAM.LookAndFeel.SkinName = "Lilian"
        Me.BTAMAM.LookAndFeel.UseDefaultLookAndFeel = False
        Me.BTAMAM.Name = "BTAMAM"
        Me.BTAMAM.Size = New System.Drawing.Size(134, 42)
        Me.BTAMAM.TabIndex = 1
        Me.BTAMAM.Text = "&Tamam"
        '
        'BEVET
        '
        Me.BEVET.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.BEVET.Appearance.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.BEVET.Appearance.ForeColor = System.Drawing.Color.Green
        Me.BEVET.Appearance.Options.UseFont = True
        Me.BEVET.Appearance.Options.UseForeColor = True
        Me.BEVET.Cursor = System.Windows.Forms.Cursors.Hand
        Me.BEVET.Image = CType(resources.GetObject("BEVET.Image"), System.Drawing.Image)
        Me.BEVET.Location = New System.Drawing.Point(32, 8)
        Me.BEVET.LookAndFeel.SkinName = "Lilian"
        Me.BEVET.LookAndFeel.UseDefaultLookAndFeel = False
        Me.BEVET.Name = "BEVET"
        Me.BEVET.Size = New System.Drawing.Size(134, 42)
        Me.BEVET.TabIndex = 0
        Me.BEVET.Text = "&Evet"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.BHAYIR)
        Me.Panel1.Controls.Add(Me.BEVET)
        Me.Panel1.Controls.Add(Me.BTAMAM)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 262)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(477, 55)
        Me.Panel1.TabIndex = 6
        '
        'LinkLabel1
        '
        Me.LinkLabel1.BackColor = System.Drawing.Color.Transparent
        Me.LinkLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.LinkLabel1.LinkColor = System.Drawing.Color.Red
        Me.LinkLabel1.Location = New System.Drawing.Point(279, 51)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(198, 20)
        Me.LinkLabel1.TabIndex = 101
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Bilgi mesajını kopyala"
        Me.LinkLabel1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'METIN
        '
        Me.METIN.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.METIN.BackColor = System.Drawing.Color.White
        Me.METIN.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.METIN.Font = New System.Drawing.Font("Calibri", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.METIN.ForeColor = System.Drawing.Color.DimGray
        Me.METIN.Location = New System.Drawing.Point(4, 70)
        Me.METIN.Name = "METIN"
        Me.METIN.ReadOnly = True
        Me.METIN.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.METIN.Size = New System.Drawing.Size(469, 185)
        Me.METIN.TabIndex = 100
        Me.METIN.TabStop = False
        Me.METIN.Text = "<Gösterilecek Mesaj>"
        '
        'bilgi
        '
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = My.Resources.Resources.kutu
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(477, 317)
        Me.ControlBox = False
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.BASLIK)
        Me.Controls.Add(Me.METIN)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "bilgi"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ChrW(160) & ChrW(160)
        Me.TopMost = True
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
