''' <summary>
''' Wraps the designer grid DGV as a configurable data-entry grid for a host form. lannolix_Yukle
''' comes first: it sets the grid's permissions, removes all columns and stores the host in TFRM.
''' The Kolon_Ekle methods then add one column per call from a type code, several of them custom
''' column classes whose cells pair with editors built on input controls. Yukle copies a DataTable
''' into the unbound cells, while Veri binds one instead. DGV's events are re-raised as xLANNOLIX_
''' events, and some also call the host's LANNOLIX_ members late-bound, ignoring any failure.
''' </summary>
Public Class TGrid

    Public ENT_GIT, YUK_GIT

#Region "Standart Olaylar"
    Public Frm
    ''' <summary>
    ''' Holds the TAdi string passed to lannolix_Yukle and stays empty until that call.
    ''' </summary>
    Public ADI As String = ""
    ''' <summary>
    ''' Host form, held late-bound as Object, so any object with the LANNOLIX_ members works. It is
    ''' set by lannolix_Yukle. Until then it is Nothing and every host call fails silently.
    ''' </summary>
    Public TFRM

    ''' <summary>
    ''' Cell that was current before the latest CurrentCellChanged. It is passed to
    ''' xLANNOLIX_Aktif_Hucre_Degisti and then replaced.
    ''' </summary>
    Public ONCEKI_HUCRE As DataGridViewCell

#Region "SatirSilmeOSNR"
#End Region

#Region "Acilis/kapanis"
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region
#End Region

#Region "Olaylari Aciktan Yazmak Lazim Olaylar"

    ''' <summary>
    ''' DataGridView whose Enter key moves along the row and wraps to the start of the next row. It
    ''' tells the host through LANNOLIX_ calls on TFRM at each step.
    ''' </summary>
    Public Class Ozel_Grid
        Inherits DataGridView

        ''' <summary>
        ''' Host object stored by the constructor. Because it is untyped, each LANNOLIX_ call on it
        ''' is resolved late-bound at run time. A host that lacks the member raises an exception at
        ''' the call, which the surrounding Try swallows, and a Nothing host behaves the same way.
        ''' </summary>
        Public TFRM
        ''' <summary>
        ''' Frm is stored as it comes, with no check. The rest makes the grid fill its parent with a
        ''' self-sizing header row. EditOnEnter opens a cell's editor as soon as the cell becomes
        ''' current, which is why an Enter pressed while typing arrives through ProcessDialogKey and
        ''' not as a plain grid key.
        ''' </summary>
        Public Sub New(ByVal Frm)
            TFRM = Frm
            ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            Dock = DockStyle.Fill
            EditMode = DataGridViewEditMode.EditOnEnter
            Location = New Point(0, 0)
            Name = "DGV"
            Size = New Size(220, 117)
            TabIndex = 0

        End Sub

        ''' <summary>
        ''' Runs for keys the grid pre-processes as dialog keys, which with EditOnEnter includes
        ''' Enter pressed while a cell editor has focus. Every key is first shown to the host
        ''' through LANNOLIX_GridTus. A host without that member raises a late-binding error that is
        ''' swallowed, so the hook is optional.
        ''' </summary>
        Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
            ' And Keys.KeyCode strips Shift, Control and Alt, so a modified Enter still counts as
            ' Enter in the branch below. Example: keyData = Keys.Enter Or Keys.Shift gives vs =
            ' Keys.Enter, while keyData itself still carries Shift.
            Dim vs = keyData And Keys.KeyCode ' vs tuşa basılan değer SHİFT
            Try
                ' The host sees every key first, with the unmasked keyData and the cell that is
                ' current before any move. It runs even for keys that end up in the base handling.
                TFRM.LANNOLIX_GridTus(keyData, CurrentCell)
            Catch ex As Exception

            End Try
            ' Keys is a flags enum, so ToString returns the bare name only when no modifier is
            ' pressed. Plain OemPeriod matches and goes to the base class as the plain key. With
            ' Shift held, it reads "OemPeriod, Shift", fails this test and reaches the last branch
            ' with the modifier kept.
            If keyData.ToString = "OemPeriod" Then
                Return MyBase.ProcessDialogKey(Keys.OemPeriod)
            ElseIf vs = Keys.Enter Then
                'İSTENİR
                Try
                    ' Called before the cell changes, so the host gets the cell the user is
                    ' leaving and can still read its content.
                    TFRM.LANNOLIX_GridEnter(CurrentCell)
                Catch ex As Exception

                End Try

                ' ColumnIndex is the position in the Columns collection, which follows the order
                ' in which columns were added, not DisplayIndex. After Sira or the user reorders
                ' columns, the wrap is triggered by the last added column even when it is not at
                ' the right edge. Without a current cell (no rows) Enter goes on to ProcessRightKey.
                If CurrentCell IsNot Nothing AndAlso CurrentCell.ColumnIndex = Me.ColumnCount - 1 Then

                    ' True when at least one row lies below. With user row adding on, the new-row
                    ' placeholder is one of those rows. Example: three data rows plus the
                    ' placeholder give RowCount 4, and Enter on the last column of row 2 tests 2 <
                    ' 3 and wraps into row 3, the placeholder.
                    If CurrentCell.RowIndex < Me.RowCount - 1 Then

                        ' Me.Item takes the column first and then the row: column index 0, the
                        ' first column in the Columns collection, on the next row down.
                        Dim Hucre As DataGridViewCell = Me.Item(0, CurrentCell.RowIndex + 1)
                        ' Setting CurrentCell to a hidden cell throws, so when column 0 is hidden
                        ' the current cell is left where it is. No later column is tried in its
                        ' place.
                        If Hucre.Visible = True Then CurrentCell = Hucre
                        ' Leaves with the default False and without calling the base class, so
                        ' neither the standard Enter handling nor the move to the right runs after
                        ' a wrap.
                        Exit Function

                    Else
                        ' On the last row the host's LANNOLIX_GridKirilim decides what happens
                        ' past the final row. The key then still goes on to ProcessRightKey below.
                        Try
                            TFRM.LANNOLIX_GridKirilim(CurrentCell)
                        Catch ex As Exception

                        End Try

                    End If
                End If


                ' Any Enter not handled by the wrap becomes a move one cell to the right, with
                ' keyData passed on unchanged. That covers every column but the last, the last
                ' column of the last row after LANNOLIX_GridKirilim, and a grid with no current
                ' cell.
                Return MyBase.ProcessRightKey(keyData)
            Else
                ' Other keys, Tab among them, keep the grid's standard dialog-key behaviour.
                Return MyBase.ProcessDialogKey(keyData)

            End If
        End Function

        ''' <summary>
        ''' Runs for key presses that reach the grid's own KeyDown handling. It repeats the Enter
        ''' rule of ProcessDialogKey so that Enter moves the same way in both key paths, and a
        ''' change to one must be made in the other. The host receives the KeyEventArgs through
        ''' LANNOLIX_GridTusBas here, not LANNOLIX_GridTus.
        ''' </summary>
        Protected Overrides Function ProcessDataGridViewKey(ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean
            Try
                ' As in ProcessDialogKey, the host is told of the key before anything else, here
                ' with the KeyEventArgs object and the current cell. The code below reads only
                ' e.KeyCode and e.KeyData, whatever the host sets on e.
                TFRM.LANNOLIX_GridTusBas(e, CurrentCell)
            Catch ex As Exception

            End Try

            ' KeyCode holds no modifier bits, so this is the same Enter test as the masked one in
            ' ProcessDialogKey.
            If e.KeyCode = Keys.Enter Then
                'İSTENİR
                Try
                    TFRM.LANNOLIX_GridEnter(CurrentCell)
                Catch ex As Exception

                End Try

                ' From here to the Return the steps match ProcessDialogKey: wrap to column 0 of
                ' the next row, or on the last row hand the cell to LANNOLIX_GridKirilim and fall
                ' through to the move right.
                If CurrentCell IsNot Nothing AndAlso CurrentCell.ColumnIndex = Me.ColumnCount - 1 Then

                    If CurrentCell.RowIndex < Me.RowCount - 1 Then

                        Dim Hucre As DataGridViewCell = Me.Item(0, CurrentCell.RowIndex + 1)
                        If Hucre.Visible = True Then CurrentCell = Hucre
                        Exit Function
                    Else
                        Try
                            TFRM.LANNOLIX_GridKirilim(CurrentCell)
                        Catch ex As Exception

                        End Try

                    End If
                End If


                ' e.KeyData keeps the modifiers, just as keyData does in the dialog-key path.
                Return MyBase.ProcessRightKey(e.KeyData)
            Else
                ' Keys other than Enter keep the standard grid handling, such as the arrows, Page
                ' Up, Page Down and Delete.
                Return MyBase.ProcessDataGridViewKey(e)
            End If
        End Function


    End Class
#End Region

#Region "Sub Olaylar"
    ''' <summary>
    ''' Lets outside code send any cell to the host's LANNOLIX_GridHucreYeri, the same host call
    ''' that DGV_CurrentCellChanged makes. H must not be Nothing, because RowIndex is read before
    ''' the Try and a NullReferenceException there reaches the caller instead of being swallowed.
    ''' </summary>
    Public Sub LANNOLIX_GridHucreYeri(ByVal H As DataGridViewCell)
        Dim RowIn As Integer = 0
        Dim ColIn As Integer = 0
        RowIn = H.RowIndex
        ColIn = H.ColumnIndex

        Try

            TFRM.LANNOLIX_GridHucreYeri(H)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Forwards a key and a cell to the host's LANNOLIX_GridTus, the call Ozel_Grid makes on each
    ''' dialog key. An exception from the host, a host without that member or a Nothing TFRM is
    ''' swallowed, so the caller never learns whether the host ran.
    ''' </summary>
    Public Sub LANNOLIX_GridTus(ByVal keyData As System.Windows.Forms.Keys, ByVal H As DataGridViewCell)
        Try

            TFRM.LANNOLIX_GridTus(keyData, H)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for LANNOLIX_GridTusBas. The KeyEventArgs object itself is passed, so any
    ''' change the host makes to it is seen by the caller afterwards.
    ''' </summary>
    Public Sub LANNOLIX_GridTusBas(ByVal e As System.Windows.Forms.KeyEventArgs, ByVal H As DataGridViewCell)
        Try

            TFRM.LANNOLIX_GridTusBas(e, H)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Forwards to the host's LANNOLIX_GridEnter, which Ozel_Grid calls on Enter before moving.
    ''' Failures are swallowed.
    ''' </summary>
    Public Sub LANNOLIX_GridEnter(ByVal Hucre As DataGridViewCell)
        Try

            TFRM.LANNOLIX_GridEnter(Hucre)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Forwards to the host's LANNOLIX_GridKirilim, the call Ozel_Grid makes when Enter is pressed
    ''' on the last column of the last row. Failures are swallowed.
    ''' </summary>
    Public Sub LANNOLIX_GridKirilim(ByVal Hucre As DataGridViewCell)
        Try

            TFRM.LANNOLIX_GridKirilim(Hucre)

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "VERI"

    ''' <summary>
    ''' Assigning a DataTable puts the grid in bound mode. lannolix_Yukle and Yukle set ColumnCount
    ''' and RowCount, which a bound grid rejects, so a grid is filled through this property or
    ''' through Yukle, not both. The getter expects the DataSource to be a DataTable or Nothing.
    ''' </summary>
    Property Veri() As DataTable
        Get
            Return DGV.DataSource
        End Get
        Set(ByVal value As DataTable)
            ' The builders give every column DataPropertyName = Alan. Binding a table whose column
            ' names equal those Alan values therefore puts each field in its own column. Assigning
            ' Nothing unbinds the grid again.
            DGV.DataSource = value

        End Set
    End Property
#End Region

#Region "DGV Ozellikleri"

    ''' <summary>
    ''' Same flag that lannolix_Yukle sets from SaltOku, and whichever is set last wins. While it is
    ''' True every cell is read-only, whatever each column's ReadOnly says.
    ''' </summary>
    Property lannolix_SaltOkunurmu() As Boolean
        Get
            Return DGV.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            DGV.ReadOnly = value
        End Set
    End Property

#End Region

#Region "Metot-Kolon"

    ''' <summary>
    ''' Builds one column from the type code CT and adds it to DGV. BT is a button, CB a check box,
    ''' and N and L are plain text with a length limit. D is a date, R and S are numeric, T and T0
    ''' are text editors, F3 and F3RO are text with a button, and AY, C and CEH are fixed lists. A
    ''' code that matches none adds nothing, and because the codes are distinct, one call adds at
    ''' most one column. Alan becomes both Name and DataPropertyName, so Yukle and binding find the
    ''' column by that field name, and Sira sets only DisplayIndex.
    ''' </summary>
    Sub lannolix_Kolon_Ekle(ByVal CT As String, ByVal Sira As Integer, ByVal Baslik As String, ByVal Alan As String, ByVal Genislik As Integer, ByVal MaxTextBoy As Integer, ByVal Bos As String, ByVal _Format As String, ByVal Yon As Integer, ByVal TBoxSaltOku As Boolean, ByVal Goster As Boolean, ByVal FR As Color, ByVal YR As Color) 'Format = 100.00
        ' One style is built per call from the colour, alignment, format and null-text arguments,
        ' and only the custom and combo columns receive it. Yon goes into Alignment as an Integer,
        ' so it must be a DataGridViewContentAlignment value, for example 16 for MiddleLeft. Bos
        ' is both the text shown for a null value and the value written back when a cell is
        ' cleared to that text.
        Dim DGVSTL As New DataGridViewCellStyle With {.BackColor = FR, .ForeColor = YR, .Alignment = Yon, .Format = _Format, .DataSourceNullValue = Bos, .NullValue = Bos}
        ' All four standard column objects are created on every call, though at most one of them
        ' is used. The combo column AY serves the AY, C and CEH codes alike.
        Dim BT As New DataGridViewButtonColumn
        Dim CK As New DataGridViewCheckBoxColumn
        Dim AY As New DataGridViewComboBoxColumn
        Dim TKS As New DataGridViewTextBoxColumn
        If CT = "BT" Then
            BT.Name = Alan
            BT.DataPropertyName = Alan
            BT.HeaderText = Baslik
            ' The buttons show Text only when UseColumnTextForButtonValue is True. Nothing here
            ' sets it, so by default each button shows its own cell's value.
            BT.Text = Baslik
            BT.DisplayIndex = Sira
            BT.Width = Genislik
            BT.Visible = Goster
            BT.ReadOnly = TBoxSaltOku
            DGV.Columns.Add(BT)
        End If

        ' Check-box columns receive no style and no length limit, so FR, YR, Yon, _Format and Bos
        ' do not reach them.
        If CT = "CB" Then
            CK.Name = Alan
            CK.DataPropertyName = Alan
            CK.HeaderText = Baslik
            CK.DisplayIndex = Sira
            CK.Width = Genislik
            CK.Visible = Goster
            CK.ReadOnly = TBoxSaltOku
            DGV.Columns.Add(CK)
        End If

        ' N and L build identical plain text columns, and nothing in this method treats the two
        ' codes differently.
        If CT = "N" Then
            TKS.Name = Alan
            TKS.DataPropertyName = Alan
            TKS.HeaderText = Baslik
            TKS.DisplayIndex = Sira
            TKS.Width = Genislik
            ' MaxInputLength limits what the user can type in the standard text editor. Values put
            ' in by Yukle or by binding are not shortened.
            TKS.MaxInputLength = MaxTextBoy
            TKS.Visible = Goster
            TKS.ReadOnly = TBoxSaltOku
            DGV.Columns.Add(TKS)
        End If

        If CT = "L" Then
            TKS.Name = Alan
            TKS.DataPropertyName = Alan
            TKS.HeaderText = Baslik
            TKS.DisplayIndex = Sira
            TKS.Width = Genislik
            TKS.MaxInputLength = MaxTextBoy
            TKS.Visible = Goster
            TKS.ReadOnly = TBoxSaltOku
            DGV.Columns.Add(TKS)
        End If
        '------------------------------------ - TARİH KOLONU
        If CT = "D" Then
            ' The constructor already sets Name, HeaderText and Automatic sorting. The lines below
            ' set Name and HeaderText again and then add the rest.
            Dim TKR As New TarihKolonu(Alan, Baslik)
            TKR.Name = Alan
            TKR.DataPropertyName = Alan
            TKR.HeaderText = Baslik
            TKR.DisplayIndex = Sira
            TKR.Width = Genislik
            TKR.Visible = Goster
            TKR.ReadOnly = TBoxSaltOku
            ' Assigning DGVSTL replaces the column's whole default cell style. These cells then
            ' show FR as background, YR as text colour, and Bos in place of a null value.
            TKR.DefaultCellStyle = DGVSTL ' Format, renklendirme
            DGV.Columns.Add(TKR)
        End If
        '------------------------------------
        If CT = "R" Then
            ' R builds a NumaraKolonu and S a SayiKolonu, and they differ in their cells.
            ' NumaraHucresi stores V_SIL's result as it is, while SayiHucresi reformats it with
            ' two decimals.
            Dim Numara As New NumaraKolonu(Alan, Baslik)
            Numara.Name = Alan
            Numara.DataPropertyName = Alan
            Numara.HeaderText = Baslik
            Numara.DisplayIndex = Sira
            Numara.Width = Genislik
            Numara.Visible = Goster
            Numara.ReadOnly = TBoxSaltOku
            Numara.DefaultCellStyle = DGVSTL ' Format, renklendirme
            Numara.Y_Format = "##,###.00"
            DGV.Columns.Add(Numara)
        End If
        '------------------------------------
        If CT = "S" Then
            Dim Sayi As New SayiKolonu(Alan, Baslik)
            Sayi.Name = Alan
            Sayi.DataPropertyName = Alan
            Sayi.HeaderText = Baslik
            Sayi.DisplayIndex = Sira
            Sayi.Width = Genislik
            Sayi.Visible = Goster
            Sayi.ReadOnly = TBoxSaltOku
            Sayi.DefaultCellStyle = DGVSTL ' Format, renklendirme
            Sayi.Y_Format = "##,###.00"
            DGV.Columns.Add(Sayi)
        End If
        '----------------------------------------------------
        If CT = "T" Then
            Dim Yazi As New YaziKolonu(Alan, Baslik, MaxTextBoy)
            ' The YaziKolonu constructor receives MaxTextBoy without storing it, so Tag is the
            ' only place on the column where the length limit is kept.
            Yazi.Tag = MaxTextBoy 'METİN KUTULARININ UZUNLUKLARININ KORUNMASI 29.04.2013
            Yazi.Name = Alan
            Yazi.DataPropertyName = Alan
            Yazi.HeaderText = Baslik
            Yazi.DisplayIndex = Sira
            Yazi.Width = Genislik
            Yazi.Visible = Goster
            Yazi.ReadOnly = TBoxSaltOku
            Yazi.DefaultCellStyle = DGVSTL ' Format, renklendirme
            DGV.Columns.Add(Yazi)

        End If
        '----------------------------------------------------
        If CT = "T0" Then
            Dim Yazi0 As New YaziKolonu0(Alan, Baslik, MaxTextBoy)
            Yazi0.Tag = MaxTextBoy 'METİN KUTULARININ UZUNLUKLARININ KORUNMASI 29.04.2013
            Yazi0.Name = Alan
            Yazi0.DataPropertyName = Alan
            Yazi0.HeaderText = Baslik
            Yazi0.DisplayIndex = Sira
            Yazi0.Width = Genislik
            Yazi0.Visible = Goster
            ' T0 ignores TBoxSaltOku and is always editable at column level. DGV.ReadOnly, set
            ' from SaltOku by lannolix_Yukle, still locks it.
            Yazi0.ReadOnly = False
            Yazi0.DefaultCellStyle = DGVSTL ' Format, renklendirme
            DGV.Columns.Add(Yazi0)

        End If
        '----------------------------------------------------
        If CT = "F3" Then
            ' Name here is this TGrid's control name; the column keeps it and a button click
            ' sends it to the host. TFRM must already hold the host form, so lannolix_Yukle has to
            ' run before an F3 or F3RO column is added. TFRM goes to a Form parameter, so an
            ' object that is not a Form fails the conversion.
            Dim YazFz As New YaziKolonuBox(Name, TFRM, Alan, Baslik, MaxTextBoy)
            ' Ata_Form already holds TFRM from the constructor and is assigned the same value
            ' again here.
            YazFz.Ata_Form = TFRM
            YazFz.Tag = MaxTextBoy 'METİN KUTULARININ UZUNLUKLARININ KORUNMASI 29.04.2013
            YazFz.Name = Alan
            YazFz.DataPropertyName = Alan
            YazFz.HeaderText = Baslik
            YazFz.DisplayIndex = Sira
            YazFz.Width = Genislik
            YazFz.Visible = Goster
            ' Like T0, an F3 column is always editable at column level, whatever TBoxSaltOku says.
            YazFz.ReadOnly = False
            YazFz.DefaultCellStyle = DGVSTL ' Format, renklendirme
            DGV.Columns.Add(YazFz)

        End If
        '----------------------------------------------------
        If CT = "F3RO" Then
            ' F3RO differs from F3 only in the column class: its editor derives from B_TextRO and
            ' its Shared Adim is separate. The same TFRM precondition applies.
            Dim YazFzF As New YaziKolonuBoxRO(Name, TFRM, Alan, Baslik, MaxTextBoy)
            YazFzF.Ata_Form = TFRM
            YazFzF.Tag = MaxTextBoy 'METİN KUTULARININ UZUNLUKLARININ KORUNMASI 29.04.2013
            YazFzF.Name = Alan
            YazFzF.DataPropertyName = Alan
            YazFzF.HeaderText = Baslik
            YazFzF.DisplayIndex = Sira
            YazFzF.Width = Genislik
            YazFzF.Visible = Goster
            YazFzF.ReadOnly = False
            YazFzF.DefaultCellStyle = DGVSTL ' Format, renklendirme
            DGV.Columns.Add(YazFzF)

        End If
        '----------------------------------------------------AY ADLARI
        If CT = "AY" Then
            AY.Name = Alan
            AY.DataPropertyName = Alan
            AY.HeaderText = Baslik
            AY.DisplayIndex = Sira
            AY.Width = Genislik
            AY.Visible = Goster
            AY.ReadOnly = TBoxSaltOku
            ' The twelve Turkish month names in calendar order, starting with Ocak. A combo cell
            ' whose value is not among its Items raises DataError, which DGV_DataError cancels.
            ' Yukle or binding must therefore supply values spelled exactly as listed here.
            AY.Items.Add("Ocak")
            AY.Items.Add("Şubat")
            AY.Items.Add("Mart")
            AY.Items.Add("Nisan")
            AY.Items.Add("Mayıs")
            AY.Items.Add("Haziran")
            AY.Items.Add("Temmuz")
            AY.Items.Add("Ağustos")
            AY.Items.Add("Eylül")
            AY.Items.Add("Ekim")
            AY.Items.Add("Kasım")
            AY.Items.Add("Aralık")

            AY.DefaultCellStyle = DGVSTL ' Format, renklendirme

            DGV.Columns.Add(AY)

        End If
        '----------------------------------------------------AY COMBO
        If CT = "C" Then

            AY.Name = Alan
            AY.DataPropertyName = Alan
            AY.HeaderText = Baslik
            AY.DisplayIndex = Sira
            AY.Width = Genislik
            AY.Visible = Goster
            AY.ReadOnly = TBoxSaltOku
            ' This C list has no empty entry, unlike the C list in lannolix_Kolon_Ekle2, so a
            ' blank cell here is not one of the list values.
            AY.Items.Add("0")
            AY.Items.Add("1")
            AY.Items.Add("2")
            AY.Items.Add("3")
            AY.Items.Add("4")
            AY.Items.Add("5")
            AY.Items.Add("6")
            AY.Items.Add("7")
            AY.Items.Add("8")
            AY.Items.Add("9")
            AY.DefaultCellStyle = DGVSTL ' Format, renklendirme
            DGV.Columns.Add(AY)

        End If
        '----------------------------------------------------CEH
        If CT = "CEH" Then

            AY.Name = Alan
            AY.DataPropertyName = Alan
            AY.HeaderText = Baslik
            AY.DisplayIndex = Sira
            AY.Width = Genislik
            AY.Visible = Goster
            AY.ReadOnly = TBoxSaltOku
            ' The empty first entry lets a blank cell hold a valid list value, unlike the C list
            ' in this method.
            AY.Items.Add("")
            AY.Items.Add("EVET")
            AY.Items.Add("HAYIR")

            AY.DefaultCellStyle = DGVSTL ' Format, renklendirme
            DGV.Columns.Add(AY)

        End If


    End Sub

    ''' <summary>
    ''' Takes the same CT codes as lannolix_Kolon_Ekle, with three differences. Siralama False makes
    ''' the column NotSortable, BT takes its Text from Bos instead of the header, and C starts with
    ''' an empty entry. Column setup changes usually have to be made in both methods.
    ''' </summary>
    Sub lannolix_Kolon_Ekle2(ByVal CT As String, ByVal Sira As Integer, ByVal Baslik As String, ByVal Alan As String, ByVal Genislik As Integer, ByVal MaxTextBoy As Integer, ByVal Bos As String, ByVal _Format As String, ByVal Yon As Integer, ByVal TBoxSaltOku As Boolean, ByVal Goster As Boolean, ByVal Siralama As Boolean, ByVal FR As Color, ByVal YR As Color) 'Format = 100.00
        Dim DGVSTL As New DataGridViewCellStyle With {.BackColor = FR, .ForeColor = YR, .Alignment = Yon, .Format = _Format, .DataSourceNullValue = Bos, .NullValue = Bos}
        Dim BT As New DataGridViewButtonColumn
        Dim CK As New DataGridViewCheckBoxColumn
        Dim AY As New DataGridViewComboBoxColumn
        Dim TKS As New DataGridViewTextBoxColumn
        ' BT and CB ignore Siralama, and button and check-box columns default to NotSortable in
        ' any case.
        If CT = "BT" Then
            BT.Name = Alan
            BT.DataPropertyName = Alan
            BT.HeaderText = Baslik
            ' As in lannolix_Kolon_Ekle, the button Text appears only while
            ' UseColumnTextForButtonValue is on.
            BT.Text = Bos 'BLANK OLDU
            BT.DisplayIndex = Sira
            BT.Width = Genislik
            BT.Visible = Goster
            BT.ReadOnly = TBoxSaltOku
            DGV.Columns.Add(BT)
        End If

        If CT = "CB" Then
            CK.Name = Alan
            CK.DataPropertyName = Alan
            CK.HeaderText = Baslik
            CK.DisplayIndex = Sira
            CK.Width = Genislik
            CK.Visible = Goster
            CK.ReadOnly = TBoxSaltOku
            DGV.Columns.Add(CK)
        End If

        If CT = "N" Then
            TKS.Name = Alan
            TKS.DataPropertyName = Alan
            TKS.HeaderText = Baslik
            TKS.DisplayIndex = Sira
            TKS.Width = Genislik
            TKS.MaxInputLength = MaxTextBoy
            TKS.Visible = Goster
            TKS.ReadOnly = TBoxSaltOku
            ' Only False is acted on. With True, SortMode stays as the column was created:
            ' Automatic for the standard text column and for each custom column constructor.
            If Siralama = False Then TKS.SortMode = DataGridViewColumnSortMode.NotSortable
            DGV.Columns.Add(TKS)
        End If

        If CT = "L" Then
            TKS.Name = Alan
            TKS.DataPropertyName = Alan
            TKS.HeaderText = Baslik
            TKS.DisplayIndex = Sira
            TKS.Width = Genislik
            TKS.MaxInputLength = MaxTextBoy
            TKS.Visible = Goster
            TKS.ReadOnly = TBoxSaltOku
            If Siralama = False Then TKS.SortMode = DataGridViewColumnSortMode.NotSortable
            DGV.Columns.Add(TKS)
        End If
        '------------------------------------ - TARİH KOLONU
        If CT = "D" Then
            Dim TKR As New TarihKolonu(Alan, Baslik)
            TKR.Name = Alan
            TKR.DataPropertyName = Alan
            TKR.HeaderText = Baslik
            TKR.DisplayIndex = Sira
            TKR.Width = Genislik
            TKR.Visible = Goster
            TKR.ReadOnly = TBoxSaltOku
            TKR.DefaultCellStyle = DGVSTL ' Format, renklendirme
            If Siralama = False Then TKR.SortMode = DataGridViewColumnSortMode.NotSortable
            DGV.Columns.Add(TKR)
        End If
        '------------------------------------
        If CT = "R" Then
            Dim Numara As New NumaraKolonu(Alan, Baslik)
            Numara.Name = Alan
            Numara.DataPropertyName = Alan
            Numara.HeaderText = Baslik
            Numara.DisplayIndex = Sira
            Numara.Width = Genislik
            Numara.Visible = Goster
            Numara.ReadOnly = TBoxSaltOku
            Numara.DefaultCellStyle = DGVSTL ' Format, renklendirme
            Numara.Y_Format = "##,###.00"
            If Siralama = False Then Numara.SortMode = DataGridViewColumnSortMode.NotSortable
            DGV.Columns.Add(Numara)
        End If
        '------------------------------------
        If CT = "S" Then
            Dim Sayi As New SayiKolonu(Alan, Baslik)
            Sayi.Name = Alan
            Sayi.DataPropertyName = Alan
            Sayi.HeaderText = Baslik
            Sayi.DisplayIndex = Sira
            Sayi.Width = Genislik
            Sayi.Visible = Goster
            Sayi.ReadOnly = TBoxSaltOku
            Sayi.DefaultCellStyle = DGVSTL ' Format, renklendirme
            Sayi.Y_Format = "##,###.00"
            If Siralama = False Then Sayi.SortMode = DataGridViewColumnSortMode.NotSortable
            DGV.Columns.Add(Sayi)
        End If
        '----------------------------------------------------
        If CT = "T" Then
            Dim Yazi As New YaziKolonu(Alan, Baslik, MaxTextBoy)
            Yazi.Tag = MaxTextBoy 'METİN KUTULARININ UZUNLUKLARININ KORUNMASI 29.04.2013
            Yazi.Name = Alan
            Yazi.DataPropertyName = Alan
            Yazi.HeaderText = Baslik
            Yazi.DisplayIndex = Sira
            Yazi.Width = Genislik
            Yazi.Visible = Goster
            Yazi.ReadOnly = TBoxSaltOku
            Yazi.DefaultCellStyle = DGVSTL ' Format, renklendirme
            If Siralama = False Then Yazi.SortMode = DataGridViewColumnSortMode.NotSortable
            DGV.Columns.Add(Yazi)

        End If
        '----------------------------------------------------
        If CT = "T0" Then
            Dim Yazi0 As New YaziKolonu0(Alan, Baslik, MaxTextBoy)
            Yazi0.Tag = MaxTextBoy 'METİN KUTULARININ UZUNLUKLARININ KORUNMASI 29.04.2013
            Yazi0.Name = Alan
            Yazi0.DataPropertyName = Alan
            Yazi0.HeaderText = Baslik
            Yazi0.DisplayIndex = Sira
            Yazi0.Width = Genislik
            Yazi0.Visible = Goster
            Yazi0.ReadOnly = False
            Yazi0.DefaultCellStyle = DGVSTL ' Format, renklendirme
            If Siralama = False Then Yazi0.SortMode = DataGridViewColumnSortMode.NotSortable
            DGV.Columns.Add(Yazi0)

        End If
        '----------------------------------------------------
        If CT = "F3" Then
            ' Name is this TGrid's control name and TFRM is the host stored by lannolix_Yukle,
            ' with the same precondition as in lannolix_Kolon_Ekle.
            Dim YazFz As New YaziKolonuBox(Name, TFRM, Alan, Baslik, MaxTextBoy)
            YazFz.Ata_Form = TFRM
            YazFz.Tag = MaxTextBoy 'METİN KUTULARININ UZUNLUKLARININ KORUNMASI 29.04.2013
            YazFz.Name = Alan
            YazFz.DataPropertyName = Alan
            YazFz.HeaderText = Baslik
            YazFz.DisplayIndex = Sira
            YazFz.Width = Genislik
            YazFz.Visible = Goster
            YazFz.ReadOnly = False
            YazFz.DefaultCellStyle = DGVSTL ' Format, renklendirme
            If Siralama = False Then YazFz.SortMode = DataGridViewColumnSortMode.NotSortable
            DGV.Columns.Add(YazFz)

        End If
        '----------------------------------------------------
        If CT = "F3RO" Then
            Dim YazFzF As New YaziKolonuBoxRO(Name, TFRM, Alan, Baslik, MaxTextBoy)
            YazFzF.Ata_Form = TFRM
            YazFzF.Tag = MaxTextBoy 'METİN KUTULARININ UZUNLUKLARININ KORUNMASI 29.04.2013
            YazFzF.Name = Alan
            YazFzF.DataPropertyName = Alan
            YazFzF.HeaderText = Baslik
            YazFzF.DisplayIndex = Sira
            YazFzF.Width = Genislik
            YazFzF.Visible = Goster
            YazFzF.ReadOnly = False
            YazFzF.DefaultCellStyle = DGVSTL ' Format, renklendirme
            If Siralama = False Then YazFzF.SortMode = DataGridViewColumnSortMode.NotSortable
            DGV.Columns.Add(YazFzF)

        End If
        '----------------------------------------------------AY ADLARI
        If CT = "AY" Then
            AY.Name = Alan
            AY.DataPropertyName = Alan
            AY.HeaderText = Baslik
            AY.DisplayIndex = Sira
            AY.Width = Genislik
            AY.Visible = Goster
            AY.ReadOnly = TBoxSaltOku
            AY.Items.Add("Ocak")
            AY.Items.Add("Şubat")
            AY.Items.Add("Mart")
            AY.Items.Add("Nisan")
            AY.Items.Add("Mayıs")
            AY.Items.Add("Haziran")
            AY.Items.Add("Temmuz")
            AY.Items.Add("Ağustos")
            AY.Items.Add("Eylül")
            AY.Items.Add("Ekim")
            AY.Items.Add("Kasım")
            AY.Items.Add("Aralık")
            AY.DefaultCellStyle = DGVSTL ' Format, renklendirme
            ' Combo columns default to NotSortable, so with Siralama True the AY, C and CEH
            ' columns still cannot be sorted by a header click.
            If Siralama = False Then AY.SortMode = DataGridViewColumnSortMode.NotSortable
            DGV.Columns.Add(AY)

        End If
        '----------------------------------------------------AY COMBO
        If CT = "C" Then

            AY.Name = Alan
            AY.DataPropertyName = Alan
            AY.HeaderText = Baslik
            AY.DisplayIndex = Sira
            AY.Width = Genislik
            AY.Visible = Goster
            AY.ReadOnly = TBoxSaltOku
            AY.Items.Add("")
            AY.Items.Add("0")
            AY.Items.Add("1")
            AY.Items.Add("2")
            AY.Items.Add("3")
            AY.Items.Add("4")
            AY.Items.Add("5")
            AY.Items.Add("6")
            AY.Items.Add("7")
            AY.Items.Add("8")
            AY.Items.Add("9")
            AY.DefaultCellStyle = DGVSTL ' Format, renklendirme
            If Siralama = False Then AY.SortMode = DataGridViewColumnSortMode.NotSortable
            DGV.Columns.Add(AY)

        End If


        '----------------------------------------------------CEH
        If CT = "CEH" Then

            AY.Name = Alan
            AY.DataPropertyName = Alan
            AY.HeaderText = Baslik
            AY.DisplayIndex = Sira
            AY.Width = Genislik
            AY.Visible = Goster
            AY.ReadOnly = TBoxSaltOku
            AY.Items.Add("")
            AY.Items.Add("EVET")
            AY.Items.Add("HAYIR")

            AY.DefaultCellStyle = DGVSTL ' Format, renklendirme
            If Siralama = False Then AY.SortMode = DataGridViewColumnSortMode.NotSortable
            DGV.Columns.Add(AY)

        End If

    End Sub

    ''' <summary>
    ''' Builds a combo column whose list comes from field FLD of every row of Dt, after fixed
    ''' leading entries. C gives an editable DropDown list whose style is kept in Tag.
    ''' DGV_EditingControlShowing applies that style, and DGV_CellValidating adds a newly typed
    ''' value to the list. CT gives fixed entries "", "." and ".." first and no Tag. Any other code
    ''' adds nothing, and Dt must not be Nothing for C or CT.
    ''' </summary>
    Sub lannolix_Kolon_Ekle_VT(ByVal FLD As String, ByVal Dt As DataTable, ByVal CT As String, ByVal Sira As Integer, ByVal Baslik As String, ByVal Alan As String, ByVal Genislik As Integer, ByVal MaxTextBoy As Integer, ByVal Bos As String, ByVal _Format As String, ByVal Yon As Integer, ByVal TBoxSaltOku As Boolean, ByVal Goster As Boolean, ByVal FR As Color, ByVal YR As Color) 'Format = 100.00
        ' Both branches give their column this style, so FR, YR, Yon, _Format and Bos apply to C
        ' and CT alike.
        Dim DGVSTL As New DataGridViewCellStyle With {.BackColor = FR, .ForeColor = YR, .Alignment = Yon, .Format = _Format, .DataSourceNullValue = Bos, .NullValue = Bos}
        Dim AY As New DataGridViewComboBoxColumn
        ' CEK is never added to any grid. In the C branch it only carries the style value that
        ' goes into Tag.
        Dim CEK As New DataGridViewComboBoxEditingControl
        Dim I As Long = 0
        '----------------------------------------------------
        If CT = "C" Then
            CEK.DropDownStyle = ComboBoxStyle.DropDown
            ' Tag marks this column as DropDown for the two handlers below. Without it, a typed
            ' value that is not in the list would raise DataError, which DGV_DataError cancels,
            ' and the value would not be kept.
            AY.Tag = CEK.DropDownStyle
            ' AutoComplete lets the editor complete typed text from the list entries.
            AY.AutoComplete = True
            AY.Name = Alan
            AY.DataPropertyName = Alan
            AY.HeaderText = Baslik
            AY.DisplayIndex = Sira
            AY.Width = Genislik
            AY.Visible = Goster
            AY.ReadOnly = TBoxSaltOku
            ' DisplayStyle ComboBox draws the drop-down button, but DisplayStyleForCurrentCellOnly
            ' limits it to the current cell, so the other cells look like plain text.
            AY.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
            AY.DisplayStyleForCurrentCellOnly = True
            AY.Items.Add("")
            For I = 0 To Dt.Rows.Count - 1
                AY.Items.Add(NULA(Dt, I, FLD))
            Next
            AY.DefaultCellStyle = DGVSTL ' Format, renklendirme
            DGV.Columns.Add(AY)

        End If
        '----------------------------------------------------
        If CT = "CT" Then
            ' In this branch CEK's style is set but not stored in Tag. The editor therefore keeps
            ' the grid's default combo style, and typed values are not added to the list.
            CEK.DropDownStyle = ComboBoxStyle.DropDownList
            AY.AutoComplete = True
            AY.Name = Alan
            AY.DataPropertyName = Alan
            AY.HeaderText = Baslik
            AY.DisplayIndex = Sira
            AY.Width = Genislik
            AY.Visible = Goster
            AY.ReadOnly = TBoxSaltOku
            ' With DisplayStyle Nothing, no cell, current or not, draws a drop-down button until
            ' its editor opens.
            AY.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
            AY.DisplayStyleForCurrentCellOnly = True
            AY.Items.Add("")
            AY.Items.Add(".")
            AY.Items.Add("..")

            For I = 0 To Dt.Rows.Count - 1
                AY.Items.Add(NULA(Dt, I, FLD))
            Next
            AY.DefaultCellStyle = DGVSTL ' Format, renklendirme
            DGV.Columns.Add(AY)

        End If

    End Sub


#End Region

#Region "Yukle"

    ''' <summary>
    ''' Registers the host and sets what the user may do with the grid. It has to run before any
    ''' column is added, because its ColumnCount = 0 removes every column and the F3 and F3RO
    ''' builders read TFRM. TForm is declared ByRef but is only read, and TAdi goes to ADI.
    ''' </summary>
    Sub lannolix_Yukle(ByRef TForm As Object, ByVal SaltOku As Boolean, ByVal Ekle As Boolean, ByVal Sil As Boolean, ByVal KolonGenislet As Boolean, ByVal KolonDegis As Boolean, ByVal TAdi As String)
        DGV.ReadOnly = SaltOku
        ' Turning Ekle on adds the new-row placeholder at the bottom. Yukle counts that
        ' placeholder in RowCount, and Enter can wrap into it.
        DGV.AllowUserToAddRows = Ekle
        DGV.AllowUserToDeleteRows = Sil
        DGV.AllowUserToResizeColumns = KolonGenislet
        DGV.AllowUserToOrderColumns = KolonDegis
        ' Because columns are cleared here, calling lannolix_Yukle again rebuilds the grid's
        ' columns from nothing.
        DGV.ColumnCount = 0
        ' Stored late-bound as Object, so every later LANNOLIX_ call resolves against this object
        ' at run time.
        TFRM = TForm
        ADI = TAdi

    End Sub

    ''' <summary>
    ''' Copies a DataTable into the unbound grid, matching each grid column to a DataTable column by
    ''' the grid column's Name, which is the Alan given when it was added. Grid columns without a
    ''' same-named field stay empty, and fields without a grid column are ignored. The grid must not
    ''' be bound (see Veri), and Dt is declared ByRef but only read.
    ''' </summary>
    Sub Yukle(ByRef Dt As DataTable)
        ' Holds the names of the grid columns found in Dt. Indexes 0 to 512 give room for 513
        ' names, and a column beyond that fails to record inside the swallowing Try.
        Dim AD(512) As String
        Dim I, J, M, K As Integer
        Dim L As Integer
        Dim D As Double
        Dim A As Date = Now.Date
        Dim AA As String = ""
        ' Clearing the rows first drops every old row, so no earlier values survive into the
        ' new load. RowCount counts the new-row placeholder while user row adding is on.
        DGV.Rows.Clear()
        ' Example: 5 rows in Dt with user row adding on give RowCount 6, with rows 0 to 4 filled
        ' and row 5 as the placeholder. If no columns exist yet and the count is above 0, the grid
        ' adds one text column of its own.
        DGV.RowCount = Dt.Rows.Count + If(DGV.AllowUserToAddRows, 1, 0) 'Veri Sayisini Dönder
        Dim TP As String = ""
        M = 0
        J = 0
        ' Cursor.Current holds only until the next message-loop pass, so the wait cursor covers
        ' the two loops and is set back at the end.
        Cursor.Current = Cursors.WaitCursor
        ' Row 0 serves as the probe: reading a field by a name Dt lacks throws, and so does
        ' reading any field when Dt has no rows. Both are swallowed, so an empty Dt records no
        ' names and only the row count is set.
        For K = 0 To DGV.Columns.Count - 1

            Try
                TP = Dt.Rows(0).Item(DGV.Columns(K).Name).GetType.ToString
                AD(M) = DGV.Columns(K).Name
                M = M + 1
            Catch ex As Exception

            End Try

        Next
        ' Each value goes through the converter chosen from its run-time type in this row, not
        ' from the column's DataType, so a null field is recognised cell by cell.
        For I = 0 To Dt.Rows.Count - 1
            For J = 0 To M - 1
                Dim TIP As String = ""
                ' A null field comes back as DBNull.Value, whose type name is System.DBNull. That
                ' case skips the cell, which stays empty because the rows were all just created.
                TIP = Dt.Rows.Item(I).Item(AD(J)).GetType.ToString
                If TIP = "System.String" Then
                    ' NULA, NULN and NULD are given the table, the row and the field rather than
                    ' the value. Their results are stored here as String, Integer and Double.
                    AA = NULA(Dt, I, AD(J))
                    DGV.Item(AD(J), I).Value = AA
                    Continue For

                End If

                ' Only Int32 goes through NULN. Int16, Int64, Decimal and Single fall through to
                ' the NULA line at the end.
                If TIP = "System.Int32" Then
                    L = NULN(Dt, I, AD(J))
                    DGV.Item(AD(J), I).Value = L
                    Continue For

                End If
                If TIP = "System.Double" Then
                    D = NULD(Dt, I, AD(J))
                    DGV.Item(AD(J), I).Value = D
                    Continue For

                End If
                If TIP = "System.DateTime" Then
                    ' A is a Date, so NULA's result is converted to Date by this assignment. A
                    ' conversion failure is not caught here and stops the load, leaving the
                    ' remaining rows unfilled.
                    A = NULA(Dt, I, AD(J))
                    DGV.Item(AD(J), I).Value = A
                    Continue For

                End If
                If TIP = "System.DBNull" Then

                    Continue For

                End If
                ' Fallback for every other type, Boolean and Decimal among them: the cell gets
                ' whatever NULA returns for the field.
                DGV.Item(AD(J), I).Value = NULA(Dt, I, AD(J))

            Next
        Next
        ' Mono opens the first cell's editor while the rows are added, before their values: load them into it.
        DGV.RefreshEdit()
        Cursor.Current = Cursors.Default

    End Sub

#End Region

#Region "TARİH KOLON"
    ' 'TARİH KOLONU
    Public Class TarihKolonu
        Inherits DataGridViewColumn

        ''' <summary>
        ''' Adi and Baslik become Name and HeaderText. The base constructor receives a TarihHucresi
        ''' as the template, so every row's cell in this column is one.
        ''' </summary>
        Sub New(ByVal Adi As String, ByVal Baslik As String)
            MyBase.New(New TarihHucresi())
            Name = Adi
            HeaderText = Baslik
            SortMode = DataGridViewColumnSortMode.Automatic

        End Sub

        ''' <summary>
        ''' A new template is accepted only when its type is TarihHucresi or one of that type's base
        ''' types, or when it is Nothing. Anything else throws InvalidCastException.
        ''' </summary>
        Public Overrides Property CellTemplate() As DataGridViewCell
            Get
                Return MyBase.CellTemplate
            End Get
            Set(ByVal value As DataGridViewCell)
                If value IsNot Nothing AndAlso
                    Not value.GetType().IsAssignableFrom(GetType(TarihHucresi)) Then

                    Throw New InvalidCastException("Tarih Hücresi Olmalı")
                End If
                MyBase.CellTemplate = value 'DEĞİLSE KOLONA EKLENĞN GİRDİYİ ATA
            End Set
        End Property

        ''' <summary>
        ''' Cell for D columns. It hands its stored text to the TbTarih-based editor and takes the
        ''' edited text back from TextBox1 when editing ends.
        ''' </summary>
        Public Class TarihHucresi
            Inherits DataGridViewTextBoxCell

            ''' <summary>
            ''' Copies the editor's TextBox1 text straight into Value when editing ends. The base
            ''' DetachEditingControl is not called, and the cast throws if the grid's editing
            ''' control is not a TarihEditingControl.
            ''' </summary>
            Public Overrides Sub DetachEditingControl()
                Dim ECO As TarihEditingControl = CType(DataGridView.EditingControl, TarihEditingControl)
                Value = ECO.TextBox1.Text
            End Sub

            ''' <summary>
            ''' Where the base call is made, it fills the editor from initialFormattedValue. The
            ''' code then overwrites TextBox1 from Value, so the editor shows the raw stored text
            ''' and not the style-formatted one.
            ''' </summary>
            Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
                ' Mono's DataGridViewTextBoxCell swaps its own text box in for (and disposes) the editor built from
                ' EditType, so the cast below would fail; there the grid has already placed this editor. Same in the cells below.
                If Type.GetType("Mono.Runtime") Is Nothing Then MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
                Dim ECO As TarihEditingControl = CType(DataGridView.EditingControl, TarihEditingControl)
                Try
                    ' CType(Value, String) throws on DBNull. The message box then shows and the
                    ' editor starts from bririrex.TTAR.b, the same value that DefaultNewRowValue
                    ' gives new rows.
                    ECO.TextBox1.Text = CType(Value, String)
                Catch ex As Exception
                    MsgBox(ex.Message)
                    ECO.TextBox1.Text = bririrex.TTAR.b
                End Try

                ECO.TextBox1.Visible = True
            End Sub

            Public Overrides ReadOnly Property EditType() As Type
                Get
                    Return GetType(TarihEditingControl)
                End Get
            End Property


            ''' <summary>
            ''' Values are held as text. A Date stored by Yukle is converted by CType to String when
            ''' the editor opens.
            ''' </summary>
            Public Overrides ReadOnly Property ValueType() As Type
                Get
                    Return GetType(String)
                End Get
            End Property
            Public Overrides ReadOnly Property DefaultNewRowValue() As Object
                Get
                    Return bririrex.TTAR.b
                End Get
            End Property


        End Class

        ''' <summary>
        ''' Editor for date cells. TbTarih supplies TextBox1, and the IDataGridViewEditingControl
        ''' members let the grid host the control, track its row and learn that its text changed.
        ''' </summary>
        Public Class TarihEditingControl
            Inherits TbTarih
            Implements IDataGridViewEditingControl
            ''' <summary>
            ''' The grid sets these three fields through the interface: the owning grid, the changed
            ''' flag and the row index.
            ''' </summary>
            Dim dataGridViewControl As DataGridView
            Dim valueIsChanged As Boolean = False
            Dim rowIndexNum As Integer

            ''' <summary>
            ''' The grid reads the formatted value from TextBox1, and DetachEditingControl reads the
            ''' same box directly.
            ''' </summary>
            Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
                Get
                    Return TextBox1.Text
                End Get
                Set(ByVal Value As Object)
                    If TypeOf Value Is String Then
                        TextBox1.Text = TextBox1.Text
                    End If
                End Set
            End Property

            Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
                Return TextBox1.Text
            End Function

            ''' <summary>
            ''' Empty, so the cell style's font and colours are not carried over to the editor.
            ''' </summary>
            Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
            End Sub

            Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
                Get
                    Return rowIndexNum
                End Get
                Set(ByVal Value As Integer)
                    rowIndexNum = Value
                End Set
            End Property

            Public Function EditingControlWantsInputKey(ByVal key As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
                ' TbTarih moves the caret over the dots itself with Left and Right.
                Select Case key And Keys.KeyCode
                    Case Keys.Left, Keys.Right
                        Return True
                End Select
                ' Every other key is left to the grid's key handling, so Up, Down, Tab and Enter
                ' still move between cells while a date is being typed.
                Return False
            End Function

            Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
            End Sub

            ''' <summary>
            ''' False: the grid does not move or resize the editor when its text changes.
            ''' </summary>
            Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
                Get
                    Return False
                End Get
            End Property

            ''' <summary>
            ''' Set by the grid when it hosts the editor. OnTextChanged needs it to notify the grid,
            ''' and a Nothing value there would throw.
            ''' </summary>
            Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
                Get
                    Return dataGridViewControl
                End Get
                Set(ByVal Value As DataGridView)
                    dataGridViewControl = Value
                End Set
            End Property

            ''' <summary>
            ''' Set True by OnTextChanged. The grid reads this flag to see whether the edit changed
            ''' anything and sets it back through the setter.
            ''' </summary>
            Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
                Get
                    Return valueIsChanged
                End Get


                Set(ByVal Value As Boolean)
                    valueIsChanged = Value
                End Set
            End Property

            ''' <summary>
            ''' The panel behind the editor takes the control's own cursor.
            ''' </summary>
            Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
                Get
                    Return MyBase.Cursor
                End Get
            End Property

            ''' <summary>
            ''' When the control's TextChanged fires, it is marked changed and the grid is told the
            ''' current cell is dirty. The grid then raises CurrentCellDirtyStateChanged, which
            ''' reaches the host as xLANNOLIX_CurrentCellDirtyStateChanged.
            ''' </summary>
            Protected Overrides Sub OnTextChanged(ByVal eventargs As System.EventArgs)
                valueIsChanged = True
                EditingControlDataGridView.NotifyCurrentCellDirty(True)
                MyBase.OnTextChanged(eventargs)
            End Sub
            Protected Sub OnValueChanged(ByVal eventargs As System.EventArgs)
                EditingControlDataGridView.NotifyCurrentCellDirty(True)
            End Sub
        End Class
    End Class

#End Region

#Region "SAYI KOLON"
    ''' <summary>
    ''' Numeric column for S codes. Its cells store two-decimal text built from what the user typed,
    ''' and the column builders set Y_Format to "##,###.00".
    ''' </summary>
    Public Class SayiKolonu
        Inherits DataGridViewColumn

        Public Y_Format As String = ""
        Sub New(ByVal Adi As String, ByVal Baslik As String)
            MyBase.New(New SayiHucresi())
            Name = Adi
            HeaderText = Baslik
            SortMode = DataGridViewColumnSortMode.Automatic
        End Sub

        Public Overrides Property CellTemplate() As DataGridViewCell
            Get
                Return MyBase.CellTemplate
            End Get
            Set(ByVal value As DataGridViewCell)
                If value IsNot Nothing AndAlso
                    Not value.GetType().IsAssignableFrom(GetType(SayiHucresi)) Then

                    Throw New InvalidCastException("Sayı Hücresi Olmalı")
                End If
                MyBase.CellTemplate = value 'DEĞİLSE KOLONA EKLENĞN GİRDİYİ ATA
            End Set
        End Property

        ''' <summary>
        ''' Cell for S columns. The edited text passes through V_SIL, Val and Format before it is
        ''' stored.
        ''' </summary>
        Public Class SayiHucresi
            Inherits DataGridViewTextBoxCell

            ''' <summary>
            ''' Normalises the typed text. Val reads V_SIL's result up to the first character it
            ''' cannot parse and always takes a period as the decimal point. Format then applies
            ''' "###,##0.00" with the current culture's separators. Example: "1234.5" gives 1234.5,
            ''' stored as "1,234.50" under a comma-grouping culture, whose group separator V_SIL drops
            ''' (so "1,5" gives 15), and "abc" gives 0, stored as "0.00". The stored value is a String even
            ''' though ValueType is Double.
            ''' </summary>
            Public Overrides Sub DetachEditingControl()
                Dim ECO As SayiEditingControl = CType(DataGridView.EditingControl, SayiEditingControl)
                Dim YZ As String = ""
                YZ = ECO.TextBox1.Text
                YZ = bririrex.V_SIL(YZ)
                Value = Format(Val(YZ), "###,##0.00")
            End Sub

            Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
                If Type.GetType("Mono.Runtime") Is Nothing Then MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
                Dim ECO As SayiEditingControl = CType(DataGridView.EditingControl, SayiEditingControl)
                Try
                    ' CType(Value, String) throws on DBNull, and the editor then starts at "0",
                    ' the Integer 0 converted to text. An empty cell (Nothing) starts there too.
                    ECO.TextBox1.Text = CType(Value, String)
                    If Value Is Nothing Then ECO.TextBox1.Text = 0
                Catch ex As Exception
                    ECO.TextBox1.Text = 0
                End Try

                ECO.TextBox1.Visible = True
            End Sub

            Public Overrides ReadOnly Property EditType() As Type
                Get
                    Return GetType(SayiEditingControl)
                End Get
            End Property

            Public Overrides ReadOnly Property ValueType() As Type
                Get
                    Return GetType(Double)
                End Get
            End Property
            ''' <summary>
            ''' New rows start with the text "0", so a fresh row and an edited row both hold
            ''' strings.
            ''' </summary>
            Public Overrides ReadOnly Property DefaultNewRowValue() As Object
                Get
                    Return "0"
                End Get
            End Property


        End Class
        ''' <summary>
        ''' Tsayi-based editor with the same interface members as TarihEditingControl.
        ''' EditingControlWantsInputKey has no body and so returns False for every key, leaving Left
        ''' and Right to the grid as well.
        ''' </summary>
        Public Class SayiEditingControl
            Inherits Tsayi
            Implements IDataGridViewEditingControl
            Dim dataGridViewControl As DataGridView
            Dim valueIsChanged As Boolean = False
            Dim rowIndexNum As Integer

            Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
                Get
                    Return TextBox1.Text
                End Get
                Set(ByVal Value As Object)
                    If TypeOf Value Is String Then
                        TextBox1.Text = TextBox1.Text
                    End If
                End Set
            End Property

            Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
                Return TextBox1.Text
            End Function

            Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
            End Sub
            Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
                Get
                    Return rowIndexNum
                End Get
                Set(ByVal Value As Integer)
                    rowIndexNum = Value
                End Set
            End Property

            Public Function EditingControlWantsInputKey(ByVal key As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
            End Function

            Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
            End Sub

            Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
                Get
                    Return False
                End Get
            End Property

            Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
                Get
                    Return dataGridViewControl
                End Get
                Set(ByVal Value As DataGridView)
                    dataGridViewControl = Value
                End Set
            End Property

            Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
                Get
                    Return valueIsChanged
                End Get
                Set(ByVal Value As Boolean)
                    valueIsChanged = Value
                End Set
            End Property

            Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
                Get
                    Return MyBase.Cursor
                End Get
            End Property

            Protected Overrides Sub OnTextChanged(ByVal eventargs As System.EventArgs)
                valueIsChanged = True
                EditingControlDataGridView.NotifyCurrentCellDirty(True)
                MyBase.OnTextChanged(eventargs)
            End Sub
            Protected Sub OnValueChanged(ByVal eventargs As System.EventArgs)
                EditingControlDataGridView.NotifyCurrentCellDirty(True)
            End Sub
        End Class
    End Class
#End Region

#Region "YAZI KOLON"

#Region "YAZAR"
    Public Class YaziKolonu
        Inherits DataGridViewColumn

        ''' <summary>
        ''' Free-text column edited through Tmetin's Metin box. lannolix_Kolon_Ekle keeps the length
        ''' limit in Tag.
        ''' </summary>
        Sub New(ByVal Adi As String, ByVal Baslik As String, ByVal MaxTextBoy As Integer)
            MyBase.New(New YaziHucresi())
            Name = Adi
            HeaderText = Baslik
            SortMode = DataGridViewColumnSortMode.Automatic

        End Sub

        Public Overrides Property CellTemplate() As DataGridViewCell
            Get
                Return MyBase.CellTemplate
            End Get
            Set(ByVal value As DataGridViewCell)
                If value IsNot Nothing AndAlso
                    Not value.GetType().IsAssignableFrom(GetType(YaziHucresi)) Then
                    Throw New InvalidCastException("Yazi Hücresi Olmalı")
                End If

                MyBase.CellTemplate = value
            End Set
        End Property

        ''' <summary>
        ''' Text cell for T columns, edited through YaziEditingControl's Metin box.
        ''' </summary>
        Public Class YaziHucresi

            Inherits DataGridViewTextBoxCell

            ''' <summary>
            ''' An error while copying Metin's text is swallowed and leaves the previous Value. The
            ''' cast before the Try is outside that handler.
            ''' </summary>
            Public Overrides Sub DetachEditingControl()

                Dim ECO As YaziEditingControl = CType(DataGridView.EditingControl, YaziEditingControl)
                Try
                    Me.Value = ECO.Metin.Text
                Catch ex As Exception

                End Try

            End Sub

            Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)

                If Type.GetType("Mono.Runtime") Is Nothing Then MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
                Dim ECO As YaziEditingControl = CType(DataGridView.EditingControl, YaziEditingControl)

                Try
                    ' CType of DBNull to String throws here and the error is swallowed. Metin then
                    ' keeps the text it already had when the editor opened.
                    ECO.Metin.Text = CType(Value, String)
                Catch ex As Exception

                End Try

                ECO.Metin.Visible = True
            End Sub

            Public Overrides ReadOnly Property EditType() As Type
                Get
                    Return GetType(YaziEditingControl)
                End Get
            End Property

            Public Overrides ReadOnly Property ValueType() As Type
                Get
                    Return GetType(String)
                End Get
            End Property
            Public Overrides ReadOnly Property DefaultNewRowValue() As Object
                Get
                    ' New rows start as the empty string rather than Nothing.
                    Return ""
                End Get
            End Property


        End Class

        ''' <summary>
        ''' Tmetin-based editor. The grid reads its value from the Metin box through the
        ''' formatted-value members.
        ''' </summary>
        Public Class YaziEditingControl
            Inherits Tmetin
            Implements IDataGridViewEditingControl

            Dim dataGridViewControl As DataGridView
            Dim valueIsChanged As Boolean = False
            Dim rowIndexNum As Integer

            Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
                Get
                    Return Metin.Text
                End Get
                Set(ByVal Value As Object)

                    If TypeOf Value Is String Then
                        Metin.Text = Metin.Text
                    End If
                End Set
            End Property

            Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
                Return Metin.Text
            End Function

            Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
            End Sub

            Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
                Get
                    Return rowIndexNum
                End Get
                Set(ByVal Value As Integer)
                    rowIndexNum = Value
                End Set
            End Property

            ''' <summary>
            ''' No body, so it returns False for every key and the grid handles all navigation keys,
            ''' Left and Right included.
            ''' </summary>
            Public Function EditingControlWantsInputKey(ByVal key As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
            End Function

            Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
            End Sub

            Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
                Get
                    Return False
                End Get
            End Property

            Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
                Get
                    Return dataGridViewControl
                End Get
                Set(ByVal Value As DataGridView)
                    dataGridViewControl = Value
                End Set
            End Property

            Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
                Get
                    Return valueIsChanged
                End Get
                Set(ByVal Value As Boolean)
                    valueIsChanged = Value
                End Set
            End Property

            Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
                Get
                    Return MyBase.Cursor
                End Get
            End Property

            Protected Overrides Sub OnTextChanged(ByVal eventargs As System.EventArgs)
                valueIsChanged = True
                EditingControlDataGridView.NotifyCurrentCellDirty(True)
                MyBase.OnTextChanged(eventargs)
            End Sub
            Protected Sub OnValueChanged(ByVal eventargs As System.EventArgs)
                EditingControlDataGridView.NotifyCurrentCellDirty(True)
            End Sub
        End Class
    End Class

#End Region

#Region "FORM OLAY YAZAR"

    ''' <summary>
    ''' Text column whose editor (B_Text) carries a button. A click is passed to the containing
    ''' form's LANNOLIX_Click together with the grid name of the clicked column.
    ''' </summary>
    Public Class YaziKolonuBox
        Inherits DataGridViewColumn
        ''' <summary>
        ''' Adim is Shared, so the whole process holds one value. Each new YaziKolonuBox overwrites
        ''' it. A button click reports Grid_Adim, the grid name given to the clicked column.
        ''' YaziKolonuBoxRO keeps a separate Adim of its own.
        ''' </summary>
        Public Shared Adim As String = ""
        ''' <summary>
        ''' This column's own copy of the grid name, which B_Click reads through a cast of the
        ''' owning column. It is Private, and the nested editor class can still read it because it
        ''' is declared inside this class.
        ''' </summary>
        Private Grid_Adim As String = ""
        ''' <summary>
        ''' Starts as a new Object and is replaced with F in the constructor and again by the column
        ''' builders.
        ''' </summary>
        Public Ata_Form = New Object

        Public Sub abc()


        End Sub

        ''' <summary>
        ''' Grid_Adi goes to both the Shared Adim and this column's Grid_Adim. MaxTextBoy is
        ''' accepted but not stored here, since the builders keep it in Tag.
        ''' </summary>
        Sub New(ByVal Grid_Adi As String, ByRef F As System.Windows.Forms.Form, ByVal Adi As String, ByVal Baslik As String, ByVal MaxTextBoy As Integer)
            MyBase.New(New YaziHucresiBox())
            Name = Adi
            Adim = Grid_Adi
            Grid_Adim = Grid_Adi
            HeaderText = Baslik
            SortMode = DataGridViewColumnSortMode.Automatic
            Ata_Form = F

        End Sub

        ''' <summary>
        ''' Same rule as the other columns: only YaziHucresiBox, one of its base types, or Nothing
        ''' is accepted as the template.
        ''' </summary>
        Public Overrides Property CellTemplate() As DataGridViewCell
            Get
                Return MyBase.CellTemplate
            End Get
            Set(ByVal value As DataGridViewCell)
                If value IsNot Nothing AndAlso
                    Not value.GetType().IsAssignableFrom(GetType(YaziHucresiBox)) Then
                    Throw New InvalidCastException("Yazi Buton Hücresi Olmalı")
                End If

                MyBase.CellTemplate = value
            End Set
        End Property

        ''' <summary>
        ''' Cell for F3 columns. It fills and reads the TextBox1 of YaziEditingControlBox, and
        ''' errors in either direction are swallowed.
        ''' </summary>
        Public Class YaziHucresiBox
            Inherits DataGridViewTextBoxCell

            Public Overrides Sub DetachEditingControl()

                Dim ECO As YaziEditingControlBox = CType(DataGridView.EditingControl, YaziEditingControlBox)
                Try
                    Me.Value = ECO.TextBox1.Text
                Catch ex As Exception

                End Try

            End Sub

            Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)

                If Type.GetType("Mono.Runtime") Is Nothing Then MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
                Dim ECO As YaziEditingControlBox = CType(DataGridView.EditingControl, YaziEditingControlBox)

                Try
                    ' On DBNull the cast throws and is swallowed, so TextBox1 keeps the text it
                    ' already had.
                    ECO.TextBox1.Text = CType(Value, String)
                Catch ex As Exception

                End Try

                ECO.TextBox1.Visible = True
            End Sub

            Public Overrides ReadOnly Property EditType() As Type
                Get
                    Return GetType(YaziEditingControlBox)
                End Get
            End Property

            Public Overrides ReadOnly Property ValueType() As Type
                Get
                    Return GetType(String)
                End Get
            End Property
            Public Overrides ReadOnly Property DefaultNewRowValue() As Object
                Get
                    Return ""
                End Get
            End Property


        End Class

        ''' <summary>
        ''' B_Text-based editor. Its Button1 click is routed to the form through B_Click, and its
        ''' text is read through TextBox1.
        ''' </summary>
        Public Class YaziEditingControlBox
            Inherits B_Text
            Implements IDataGridViewEditingControl

            Dim dataGridViewControl As DataGridView
            Dim valueIsChanged As Boolean = False
            Dim rowIndexNum As Integer

            ''' <summary>
            ''' The target is Me.ParentForm, the form that contains the grid at click time, not
            ''' Ata_Form or TFRM. If that form lacks LANNOLIX_Click, or the editor is not yet on a
            ''' form, the exception is swallowed and the click does nothing.
            ''' </summary>
            Public Sub B_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
                Try
                    Dim Frm As Object = Me.ParentForm
                    ' The current cell's owning column is cast to YaziKolonuBox, so the name sent
                    ' is that column's Grid_Adim. sender and e are the button's own click
                    ' arguments.
                    Frm.LANNOLIX_Click(CType(EditingControlDataGridView.CurrentCell.OwningColumn, YaziKolonuBox).Grid_Adim, sender, e)
                Catch ex As Exception

                End Try

            End Sub


            Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
                Get
                    Return TextBox1.Text
                End Get
                Set(ByVal Value As Object)

                    If TypeOf Value Is String Then
                        TextBox1.Text = TextBox1.Text
                    End If
                End Set
            End Property

            Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
                Return TextBox1.Text
            End Function

            Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
            End Sub

            Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
                Get
                    Return rowIndexNum
                End Get
                Set(ByVal Value As Integer)
                    rowIndexNum = Value
                End Set
            End Property

            ''' <summary>
            ''' Without a body this returns False for every key, so all navigation keys go to the
            ''' grid.
            ''' </summary>
            Public Function EditingControlWantsInputKey(ByVal key As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
            End Function

            Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
            End Sub

            Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
                Get
                    Return False
                End Get
            End Property

            Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
                Get
                    Return dataGridViewControl
                End Get
                Set(ByVal Value As DataGridView)
                    dataGridViewControl = Value
                End Set
            End Property

            Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
                Get
                    Return valueIsChanged
                End Get
                Set(ByVal Value As Boolean)
                    valueIsChanged = Value
                End Set
            End Property

            Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
                Get
                    Return MyBase.Cursor
                End Get
            End Property

            Protected Overrides Sub OnTextChanged(ByVal eventargs As System.EventArgs)
                valueIsChanged = True
                EditingControlDataGridView.NotifyCurrentCellDirty(True)
                MyBase.OnTextChanged(eventargs)
            End Sub
            Protected Sub OnValueChanged(ByVal eventargs As System.EventArgs)
                EditingControlDataGridView.NotifyCurrentCellDirty(True)
            End Sub
        End Class
    End Class

#End Region

#Region "FORM OLAY YAZ SALTOKU"

    ''' <summary>
    ''' Same shape as YaziKolonuBox. Its nested cell and editor types carry the same names but are
    ''' distinct types, and the editor derives from B_TextRO.
    ''' </summary>
    Public Class YaziKolonuBoxRO
        Inherits DataGridViewColumn
        ''' <summary>
        ''' Shared across every YaziKolonuBoxRO and separate from YaziKolonuBox.Adim. Each
        ''' constructor call overwrites it.
        ''' </summary>
        Public Shared Adim As String = ""
        Private Grid_Adim As String = ""
        Public Ata_Form = New Object

        Sub New(ByVal Grid_Adi As String, ByRef F As System.Windows.Forms.Form, ByVal Adi As String, ByVal Baslik As String, ByVal MaxTextBoy As Integer)
            ' Inside this class YaziHucresiBox resolves to the nested
            ' YaziKolonuBoxRO.YaziHucresiBox, whose EditType is this class's own editor.
            MyBase.New(New YaziHucresiBox())
            Name = Adi
            Adim = Grid_Adi
            Grid_Adim = Grid_Adi
            HeaderText = Baslik
            SortMode = DataGridViewColumnSortMode.Automatic
            Ata_Form = F

        End Sub

        Public Overrides Property CellTemplate() As DataGridViewCell
            Get
                Return MyBase.CellTemplate
            End Get
            Set(ByVal value As DataGridViewCell)
                If value IsNot Nothing AndAlso
                    Not value.GetType().IsAssignableFrom(GetType(YaziHucresiBox)) Then
                    Throw New InvalidCastException("Yazi Buton Hücresi Olmalı")
                End If

                MyBase.CellTemplate = value
            End Set
        End Property

        ''' <summary>
        ''' A type separate from YaziKolonuBox.YaziHucresiBox. It differs only in pairing with the
        ''' B_TextRO-based editor below.
        ''' </summary>
        Public Class YaziHucresiBox
            Inherits DataGridViewTextBoxCell

            Public Overrides Sub DetachEditingControl()

                Dim ECO As YaziEditingControlBox = CType(DataGridView.EditingControl, YaziEditingControlBox)
                Try
                    Me.Value = ECO.TextBox1.Text
                Catch ex As Exception

                End Try

            End Sub

            Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)

                If Type.GetType("Mono.Runtime") Is Nothing Then MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
                Dim ECO As YaziEditingControlBox = CType(DataGridView.EditingControl, YaziEditingControlBox)

                Try
                    ECO.TextBox1.Text = CType(Value, String)
                Catch ex As Exception

                End Try

                ECO.TextBox1.Visible = True
            End Sub

            Public Overrides ReadOnly Property EditType() As Type
                Get
                    Return GetType(YaziEditingControlBox)
                End Get
            End Property

            Public Overrides ReadOnly Property ValueType() As Type
                Get
                    Return GetType(String)
                End Get
            End Property
            Public Overrides ReadOnly Property DefaultNewRowValue() As Object
                Get
                    Return ""
                End Get
            End Property


        End Class

        Public Class YaziEditingControlBox
            Inherits B_TextRO
            Implements IDataGridViewEditingControl

            Dim dataGridViewControl As DataGridView
            Dim valueIsChanged As Boolean = False
            Dim rowIndexNum As Integer

            ''' <summary>
            ''' As in YaziKolonuBox, the click goes to Me.ParentForm's LANNOLIX_Click. The column is
            ''' cast to YaziKolonuBoxRO here, and a failed cast, like any other failure, is
            ''' swallowed.
            ''' </summary>
            Public Sub B_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
                Try
                    Dim Frm As Object = Me.ParentForm
                    Frm.LANNOLIX_Click(CType(EditingControlDataGridView.CurrentCell.OwningColumn, YaziKolonuBoxRO).Grid_Adim, sender, e)
                Catch ex As Exception

                End Try

            End Sub

            Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
                Get
                    Return TextBox1.Text
                End Get
                Set(ByVal Value As Object)

                    If TypeOf Value Is String Then
                        TextBox1.Text = TextBox1.Text
                    End If
                End Set
            End Property

            Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
                Return TextBox1.Text
            End Function

            Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
            End Sub

            Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
                Get
                    Return rowIndexNum
                End Get
                Set(ByVal Value As Integer)
                    rowIndexNum = Value
                End Set
            End Property

            Public Function EditingControlWantsInputKey(ByVal key As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
            End Function

            Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
            End Sub

            Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
                Get
                    Return False
                End Get
            End Property

            Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
                Get
                    Return dataGridViewControl
                End Get
                Set(ByVal Value As DataGridView)
                    dataGridViewControl = Value
                End Set
            End Property

            Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
                Get
                    Return valueIsChanged
                End Get
                Set(ByVal Value As Boolean)
                    valueIsChanged = Value
                End Set
            End Property

            Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
                Get
                    Return MyBase.Cursor
                End Get
            End Property

            Protected Overrides Sub OnTextChanged(ByVal eventargs As System.EventArgs)
                valueIsChanged = True
                EditingControlDataGridView.NotifyCurrentCellDirty(True)
                MyBase.OnTextChanged(eventargs)
            End Sub
            Protected Sub OnValueChanged(ByVal eventargs As System.EventArgs)
                EditingControlDataGridView.NotifyCurrentCellDirty(True)
            End Sub
        End Class
    End Class

#End Region

#Region "YAZI KOLONU 0'LI"
    ''' <summary>
    ''' Same as YaziKolonu, except that the editor derives from Tmetin0. The builders always leave
    ''' this column editable at column level.
    ''' </summary>
    Public Class YaziKolonu0
        Inherits DataGridViewColumn
        Sub New(ByVal Adi As String, ByVal Baslik As String, ByVal MaxTextBoy As Integer)
            MyBase.New(New YaziHucresi0())
            Name = Adi
            HeaderText = Baslik
            SortMode = DataGridViewColumnSortMode.Automatic

        End Sub

        Public Overrides Property CellTemplate() As DataGridViewCell
            Get
                Return MyBase.CellTemplate
            End Get
            Set(ByVal value As DataGridViewCell)
                If value IsNot Nothing AndAlso
                    Not value.GetType().IsAssignableFrom(GetType(YaziHucresi0)) Then
                    Throw New InvalidCastException("Yazi Hücresi Olmalı")
                End If

                MyBase.CellTemplate = value
            End Set
        End Property

        ''' <summary>
        ''' Text cell for T0 columns, reading and writing YaziEditingControl0's Metin box.
        ''' </summary>
        Public Class YaziHucresi0

            Inherits DataGridViewTextBoxCell

            Public Overrides Sub DetachEditingControl()

                Dim ECO As YaziEditingControl0 = CType(DataGridView.EditingControl, YaziEditingControl0)
                Try
                    Me.Value = ECO.Metin.Text
                Catch ex As Exception

                End Try

            End Sub

            Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)

                If Type.GetType("Mono.Runtime") Is Nothing Then MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
                Dim ECO As YaziEditingControl0 = CType(DataGridView.EditingControl, YaziEditingControl0)

                Try
                    ECO.Metin.Text = CType(Value, String)
                Catch ex As Exception

                End Try

                ECO.Metin.Visible = True
            End Sub

            Public Overrides ReadOnly Property EditType() As Type
                Get
                    Return GetType(YaziEditingControl0)
                End Get
            End Property

            Public Overrides ReadOnly Property ValueType() As Type
                Get
                    Return GetType(String)
                End Get
            End Property
            Public Overrides ReadOnly Property DefaultNewRowValue() As Object
                Get
                    Return ""
                End Get
            End Property


        End Class

        ''' <summary>
        ''' Tmetin0-based editor with the same interface members as YaziEditingControl.
        ''' </summary>
        Public Class YaziEditingControl0
            Inherits Tmetin0
            Implements IDataGridViewEditingControl

            Dim dataGridViewControl As DataGridView
            Dim valueIsChanged As Boolean = False
            Dim rowIndexNum As Integer

            Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
                Get
                    Return Metin.Text
                End Get
                Set(ByVal Value As Object)

                    If TypeOf Value Is String Then
                        Metin.Text = Metin.Text
                    End If
                End Set
            End Property

            Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
                Return Metin.Text
            End Function

            Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
            End Sub

            Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
                Get
                    Return rowIndexNum
                End Get
                Set(ByVal Value As Integer)
                    rowIndexNum = Value
                End Set
            End Property

            Public Function EditingControlWantsInputKey(ByVal key As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
            End Function

            Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
            End Sub

            Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
                Get
                    Return False
                End Get
            End Property

            Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
                Get
                    Return dataGridViewControl
                End Get
                Set(ByVal Value As DataGridView)
                    dataGridViewControl = Value
                End Set
            End Property

            Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
                Get
                    Return valueIsChanged
                End Get
                Set(ByVal Value As Boolean)
                    valueIsChanged = Value
                End Set
            End Property

            Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
                Get
                    Return MyBase.Cursor
                End Get
            End Property

            Protected Overrides Sub OnTextChanged(ByVal eventargs As System.EventArgs)
                valueIsChanged = True
                EditingControlDataGridView.NotifyCurrentCellDirty(True)
                MyBase.OnTextChanged(eventargs)
            End Sub
            Protected Sub OnValueChanged(ByVal eventargs As System.EventArgs)
                EditingControlDataGridView.NotifyCurrentCellDirty(True)
            End Sub
        End Class
    End Class

#End Region

#End Region

#Region "NUMARA KOLON"
    ''' <summary>
    ''' Numeric column for R codes. Unlike SayiKolonu, it keeps V_SIL's result without reformatting
    ''' it.
    ''' </summary>
    Public Class NumaraKolonu
        Inherits DataGridViewColumn

        Public Y_Format As String = ""
        Sub New(ByVal Adi As String, ByVal Baslik As String)
            MyBase.New(New NumaraHucresi())
            Name = Adi
            HeaderText = Baslik
            SortMode = DataGridViewColumnSortMode.Automatic
            ValueType = GetType(Double)
        End Sub

        Public Overrides Property CellTemplate() As DataGridViewCell
            Get
                Return MyBase.CellTemplate
            End Get
            Set(ByVal value As DataGridViewCell)
                If value IsNot Nothing AndAlso
                    Not value.GetType().IsAssignableFrom(GetType(NumaraHucresi)) Then

                    Throw New InvalidCastException("Sayı Hücresi Olmalı")
                End If
                MyBase.CellTemplate = value
            End Set
        End Property

        ''' <summary>
        ''' Cell for R columns. Its editor starts at "0" for empty or DBNull values, and the edited
        ''' text passes only through V_SIL.
        ''' </summary>
        Public Class NumaraHucresi
            Inherits DataGridViewTextBoxCell

            Public Overrides Sub DetachEditingControl()
                Dim ECO As NumaraEditingControl = CType(DataGridView.EditingControl, NumaraEditingControl)
                Dim YZ As String = ""
                YZ = ECO.TextBox1.Text
                YZ = bririrex.V_SIL(YZ)
                ' The text after V_SIL is stored as a String, with no Val or Format step, so what
                ' is stored depends only on V_SIL.
                Value = YZ
            End Sub

            Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
                If Type.GetType("Mono.Runtime") Is Nothing Then MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
                Dim ECO As NumaraEditingControl = CType(DataGridView.EditingControl, NumaraEditingControl)

                ' As in SayiHucresi, a DBNull value or an empty cell opens the editor at "0".
                Try
                    ECO.TextBox1.Text = CType(Value, String)
                    If Value Is Nothing Then ECO.TextBox1.Text = 0
                Catch ex As Exception
                    ECO.TextBox1.Text = 0
                End Try

                ECO.TextBox1.Visible = True
            End Sub

            Public Overrides ReadOnly Property EditType() As Type
                Get
                    Return GetType(NumaraEditingControl)
                End Get
            End Property

            Public Overrides ReadOnly Property ValueType() As Type
                Get
                    Return GetType(Double)
                End Get
            End Property
            Public Overrides ReadOnly Property DefaultNewRowValue() As Object
                Get
                    Return "0"
                End Get
            End Property


        End Class
        ''' <summary>
        ''' TNsayi-based editor whose interface members match SayiEditingControl's.
        ''' </summary>
        Public Class NumaraEditingControl
            Inherits TNsayi
            Implements IDataGridViewEditingControl
            Dim dataGridViewControl As DataGridView
            Dim valueIsChanged As Boolean = False
            Dim rowIndexNum As Integer

            Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
                Get
                    Return TextBox1.Text
                End Get
                Set(ByVal Value As Object)
                    If TypeOf Value Is String Then
                        TextBox1.Text = TextBox1.Text
                    End If
                End Set
            End Property

            Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
                Return TextBox1.Text
            End Function

            Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
            End Sub
            Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
                Get
                    Return rowIndexNum
                End Get
                Set(ByVal Value As Integer)
                    rowIndexNum = Value
                End Set
            End Property

            ''' <summary>
            ''' No body, so it returns False for every key and the grid keeps all navigation keys.
            ''' </summary>
            Public Function EditingControlWantsInputKey(ByVal key As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
            End Function

            Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
            End Sub

            Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
                Get
                    Return False
                End Get
            End Property

            Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
                Get
                    Return dataGridViewControl
                End Get
                Set(ByVal Value As DataGridView)
                    dataGridViewControl = Value
                End Set
            End Property

            Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
                Get
                    Return valueIsChanged
                End Get
                Set(ByVal Value As Boolean)
                    valueIsChanged = Value
                End Set
            End Property

            Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
                Get
                    Return MyBase.Cursor
                End Get
            End Property

            Protected Overrides Sub OnTextChanged(ByVal eventargs As System.EventArgs)
                valueIsChanged = True
                EditingControlDataGridView.NotifyCurrentCellDirty(True)
                MyBase.OnTextChanged(eventargs)
            End Sub
            Protected Sub OnValueChanged(ByVal eventargs As System.EventArgs)
                EditingControlDataGridView.NotifyCurrentCellDirty(True)
            End Sub
        End Class
    End Class
#End Region

#Region "OLAYLARIN ACIKTAN KODLANMASI"

#Region "Standart Olaylar"

    ''' <summary>
    ''' Re-raises focus as xLANNOLIX_Odak, with DGV as sender.
    ''' </summary>
    Private Sub DGV_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGV.GotFocus
        RaiseEvent xLANNOLIX_Odak(sender, e)

    End Sub

    ''' <summary>
    ''' Focus is taken before the event is raised, so when the grid did not already have focus,
    ''' xLANNOLIX_Odak can fire ahead of xLANNOLIX_Scroll.
    ''' </summary>
    Private Sub DGV_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles DGV.Scroll
        DGV.Focus()
        RaiseEvent xLANNOLIX_Scroll(sender, e)

    End Sub

    ''' <summary>
    ''' Handling DataError at all stops the grid's default error dialog, and ThrowException is left
    ''' False, so nothing is thrown. Cancel = True is set for every error, whatever its context, and
    ''' nothing is reported to the host.
    ''' </summary>
    Private Sub DGV_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGV.DataError
        e.Cancel = True

    End Sub
#End Region

#Region "HUCRE YERI - LANNOLIX DLL KULLANIMI"

    ''' <summary>
    ''' The host receives DGV.CurrentCell rather than the cell given in e. With no current cell, the
    ''' top-left cell is sent instead.
    ''' </summary>
    Private Sub DGV_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV.CellContentClick
        Dim RowIn As Integer = 0
        Dim ColIn As Integer = 0
        Dim H As DataGridViewCell
        Try
            H = DGV.CurrentCell
        Catch ex As Exception
            Exit Sub
        End Try
        If H Is Nothing Then
            H = DGV.Item(0, 0)
        End If
        RowIn = H.RowIndex
        ColIn = H.ColumnIndex

        Try

            ' Failures, including a host without LANNOLIX_GridHucreClick or a Nothing TFRM, are
            ' swallowed.
            TFRM.LANNOLIX_GridHucreClick(H)

        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "HUCRE-ODAK-BUTIN"

    ''' <summary>
    ''' The host's LANNOLIX_GridHucreYeri runs first, then BeginEdit(True) opens the editor with its
    ''' text selected. Both calls share one Try, so if the host call throws or the member is
    ''' missing, the editor is not opened here.
    ''' </summary>
    Private Sub DGV_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGV.CurrentCellChanged
        Dim RowIn As Integer = 0
        Dim ColIn As Integer = 0
        Dim H As DataGridViewCell
        Try
            H = DGV.CurrentCell
        Catch ex As Exception
            Exit Sub
        End Try

        ' The fallback to the top-left cell applies only when the grid has rows and columns.
        ' Otherwise H stays Nothing and the host receives Nothing.
        If H Is Nothing AndAlso DGV.RowCount > 0 AndAlso DGV.ColumnCount > 0 Then H = DGV.Item(0, 0)
        If H IsNot Nothing Then
            RowIn = H.RowIndex
            ColIn = H.ColumnIndex
        End If
        Try
            TFRM.LANNOLIX_GridHucreYeri(H)
            DGV.BeginEdit(True)
            ' Mono shows the editor without the keyboard focus: hand it the focus that the grid has.
            If DGV.ContainsFocus Then DGV.EditingControl.Focus()
        Catch ex As Exception

        End Try


        ' On the first change there is no earlier cell, so the new cell stands in for it and
        ' handlers see the same cell as both current and previous.
        If ONCEKI_HUCRE Is Nothing Then ONCEKI_HUCRE = DGV.CurrentCell

        RaiseEvent xLANNOLIX_Aktif_Hucre_Degisti(sender, e, ONCEKI_HUCRE)

        ' Stored after the event so that the next change reports this cell. If the current cell
        ' has just become Nothing, this resets ONCEKI_HUCRE, and the next change again reports the
        ' new cell as its own predecessor.
        ONCEKI_HUCRE = DGV.CurrentCell

    End Sub

    Private Sub DGV_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DGV.MouseDown
        ' Mono's grid takes no focus on a click, so the cell's editor would get none.
        DGV.Focus()
        RaiseEvent xLANNOLIX_Fareye_Basildi(sender, e)

    End Sub

#End Region

#Region "GRID BOYUT DEGISTI"

    ''' <summary>
    ''' Re-raises column width changes, including those the user makes by dragging when
    ''' lannolix_Yukle allowed resizing.
    ''' </summary>
    Private Sub DGV_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles DGV.ColumnWidthChanged
        RaiseEvent xLANNOLIX_ColumnWidthChanged(sender, e)

    End Sub

    ''' <summary>
    ''' Re-raises column moves, including user reordering when lannolix_Yukle allowed it. A move
    ''' changes DisplayIndex only, not the ColumnIndex that Ozel_Grid's wrap rule uses.
    ''' </summary>
    Private Sub DGV_ColumnDisplayIndexChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles DGV.ColumnDisplayIndexChanged
        RaiseEvent xLANNOLIX_ColumnDisplayIndexChanged(sender, e)

    End Sub

#End Region

#End Region

#Region "Olaylar"

#Region "Row State"

    ''' <summary>
    ''' Row state changes are re-raised unchanged.
    ''' </summary>
    Private Sub DGV_RowStateChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowStateChangedEventArgs) Handles DGV.RowStateChanged
        RaiseEvent xLANNOLIX_RowStateChanged(sender, e)

    End Sub

#End Region

#Region "EDIT-CELLEDITENDEDIT-ROWVALIDATED"

    ''' <summary>
    ''' Fires after the editor closes, so by then DetachEditingControl of a custom cell has already
    ''' written its Value.
    ''' </summary>
    Private Sub DGV_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV.CellEndEdit
        RaiseEvent xLANNOLIX_CellEndEdit(sender, e)
    End Sub

    ''' <summary>
    ''' Re-raised unchanged after the grid validates a row.
    ''' </summary>
    Private Sub DGV_RowValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV.RowValidated
        RaiseEvent xLANNOLIX_RowValidated(sender, e)

    End Sub


    Private Sub DGV_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DGV.EditingControlShowing
        ' A combo column whose Tag holds a ComboBoxStyle gives that style to the shared editor.
        If TypeOf e.Control Is DataGridViewComboBoxEditingControl AndAlso TypeOf DGV.CurrentCell.OwningColumn.Tag Is ComboBoxStyle Then
            CType(e.Control, ComboBox).DropDownStyle = CType(DGV.CurrentCell.OwningColumn.Tag, ComboBoxStyle)
        End If
        ' The event reaches the host only after the style above is set, so a handler of
        ' xLANNOLIX_EditingControlShowing can change it again.
        RaiseEvent xLANNOLIX_EditingControlShowing(sender, e)

    End Sub

    ''' <summary>
    ''' A value typed into a DropDown combo column is added to that column's list, so the cell
    ''' accepts it.
    ''' </summary>
    Private Sub DGV_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DGV.CellValidating
        ' TryCast gives Nothing for columns that are not combo columns, so only combo columns are
        ' checked.
        Dim Kolon As DataGridViewComboBoxColumn = TryCast(DGV.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)
        ' IsCurrentCellInEditMode limits this to values the user has just typed, and Contains
        ' compares with Equals, so "A" and "a" are separate entries. Example: typing X into a C
        ' column from lannolix_Kolon_Ekle_VT whose list is "", A, B adds X as a fourth entry
        ' before the value is committed.
        If Kolon IsNot Nothing AndAlso DGV.IsCurrentCellInEditMode AndAlso TypeOf Kolon.Tag Is ComboBoxStyle AndAlso CType(Kolon.Tag, ComboBoxStyle) = ComboBoxStyle.DropDown AndAlso e.FormattedValue IsNot Nothing AndAlso Not Kolon.Items.Contains(e.FormattedValue) Then
            Kolon.Items.Add(e.FormattedValue)
        End If
    End Sub
    ''' <summary>
    ''' Unlike the other re-raised events, any exception from a handler of xLANNOLIX_Sorted is
    ''' swallowed here.
    ''' </summary>
    Private Sub DGV_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGV.Sorted
        Try
            RaiseEvent xLANNOLIX_Sorted(sender, e)

        Catch ex As Exception

        End Try
    End Sub


#End Region

#Region "EDITMODE-CELLVALUEPUSHED"

    ''' <summary>
    ''' Re-raised when DGV's EditMode property changes.
    ''' </summary>
    Private Sub DGV_EditModeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGV.EditModeChanged
        RaiseEvent xLANNOLIX_EditModeChanged(sender, e)

    End Sub

    ''' <summary>
    ''' NotifyCurrentCellDirty calls from the custom editors are what usually lead here.
    ''' </summary>
    Private Sub DGV_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGV.CurrentCellDirtyStateChanged
        RaiseEvent xLANNOLIX_CurrentCellDirtyStateChanged(sender, e)

    End Sub


    ''' <summary>
    ''' The grid raises CellValuePushed only in virtual mode, and nothing in this class turns
    ''' VirtualMode on.
    ''' </summary>
    Private Sub DGV_CellValuePushed(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValueEventArgs) Handles DGV.CellValuePushed
        RaiseEvent xLANNOLIX_CellValuePushed(sender, e)

    End Sub
    ''' <summary>
    ''' Fires for values set in code as well, so Yukle raises it for every cell it fills.
    ''' </summary>
    Private Sub DGV_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV.CellValueChanged
        RaiseEvent xLANNOLIX_CellValueChanged(sender, e)

    End Sub
#End Region

#Region "CELLBEGINEDIT"

    ''' <summary>
    ''' The handler receives the cancel arguments, and setting e.Cancel keeps the cell from entering
    ''' edit mode, which also stops the BeginEdit call in DGV_CurrentCellChanged.
    ''' </summary>
    Private Sub DGV_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DGV.CellBeginEdit
        RaiseEvent xLANNOLIX_CellBeginEdit(sender, e)

    End Sub


#End Region

#Region "KEY"

    ''' <summary>
    ''' Passes the grid's KeyEventArgs on unchanged, with DGV as sender.
    ''' </summary>
    Private Sub DGV_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DGV.KeyDown
        RaiseEvent xLANNOLIX_KeyDown(sender, e)

    End Sub

    Private Sub DGV_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DGV.KeyPress
        RaiseEvent xLANNOLIX_KeyPress(sender, e)

    End Sub

    Private Sub DGV_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DGV.KeyUp
        RaiseEvent xLANNOLIX_KeyUp(sender, e)

    End Sub


#End Region

#End Region

#Region "OLAYLAR"

#Region "ODAK-AKTİF-FAREYE BASILDI-KOLON BOYUT DEGISTI-KOLON YER DEGISTI-GRID KAYDIDI-SATIR DURUM DEGISTI-CELL END EDIT-ROW VALID-EDITING CONTROL SHOWING-SIRALAMA"


    Public Event xLANNOLIX_Odak(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Bir_Onceki_Hucre is the previous current cell kept in ONCEKI_HUCRE, or the new cell itself
    ''' on the first change or after the current cell was cleared.
    ''' </summary>
    Public Event xLANNOLIX_Aktif_Hucre_Degisti(ByVal sender As Object, ByVal e As System.EventArgs, ByVal Bir_Onceki_Hucre As DataGridViewCell)

    Public Event xLANNOLIX_Fareye_Basildi(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event xLANNOLIX_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs)
    Public Event xLANNOLIX_ColumnDisplayIndexChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs)

    ''' <summary>
    ''' When DGV did not already have focus, this is raised after xLANNOLIX_Odak.
    ''' </summary>
    Public Event xLANNOLIX_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs)
    Public Event xLANNOLIX_RowStateChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowStateChangedEventArgs)


    Public Event xLANNOLIX_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    Public Event xLANNOLIX_RowValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    ''' <summary>
    ''' Raised after DGV_EditingControlShowing has applied a combo column's Tag style.
    ''' </summary>
    Public Event xLANNOLIX_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs)

    Public Event xLANNOLIX_Sorted(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region

#Region "EDITMODE-KODER DUZENLEMELI KALMASI GEREKEN EKLENTI-CELLVALUEPUSHED"

    Public Event xLANNOLIX_EditModeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event xLANNOLIX_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Event xLANNOLIX_CellValuePushed(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValueEventArgs)
    Public Event xLANNOLIX_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
#End Region

#Region "CellBeginEdit"

    Public Event xLANNOLIX_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs)

#End Region

#Region "Key Olaylari"

    '------------------------------------------------------
    Public Event xLANNOLIX_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event xLANNOLIX_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    Public Event xLANNOLIX_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
#End Region

#Region "BUTON LOSE"

    Public Event xLANNOLIX_But_Down(ByVal sender As Object, ByVal Alan As String)

#End Region

#End Region

End Class
