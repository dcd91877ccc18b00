''' <summary>
''' Holds one stock entry or exit document, its header in StokGC_Baslik and its lines in
''' StokGC_Satirlari. It loads, saves, updates and deletes that document together with the stock
''' quantities it moves. Types 1 (exit, 'C') and 6 (entry, 'G') are the ones handled.
''' </summary>
Public Class X_StokGC

    ''' <summary>
    ''' The header that every method here shares. StokGC_Bul fills it from stkhmas and
    ''' StokGC_Hesapla writes its totals. The save, delete and stock methods read a_tur and a_id
    ''' from it to address the stored header and line rows, so those two fields must point at the
    ''' intended document before any of them runs.
    ''' </summary>
    Public StokGC_Baslik As New Veri_Master
    ''' <summary>
    ''' Lines are kept in list order. StokGC_Ekle numbers the stored rows from this order.
    ''' Satir_Stoklari_Yansit walks the list only to pick out the stock ids whose movement is
    ''' applied or reversed, and the quantities it moves are read back from stkhdet.
    ''' </summary>
    Public StokGC_Satirlari As New List(Of Veri_Detay)
    ''' <summary>
    ''' The last error text set by a failing method. It is not cleared on success, so read it only
    ''' after a failure.
    ''' </summary>
    Public Hata_text As String = ""

    ''' <summary>
    ''' StokGC_Bul calls this when the requested header is not found. A failed load therefore leaves
    ''' a_tur and a_id at 0, and StokGC_Sil, StokGC_Guncelle and StokGC_Satir_Sil then refuse to run
    ''' on this object.
    ''' </summary>
    Public Sub StokGC_Baslik_Temizle()
        StokGC_Baslik.Temizle()
    End Sub
    ''' <summary>
    ''' Only the in-memory list is emptied. No stored stkhdet row is touched and no stock quantity
    ''' changes.
    ''' </summary>
    Public Sub StokGC_Satirlari_Temizle()
        StokGC_Satirlari.Clear()
    End Sub
    ''' <summary>
    ''' Both members already have initializers, so this assigns a second fresh header and list.
    ''' Either way a new object starts with a_tur and a_id at 0, the general discount type at F5 and
    ''' no lines.
    ''' </summary>
    Public Sub New()
        StokGC_Baslik = New Veri_Master
        StokGC_Satirlari = New List(Of Veri_Detay)
    End Sub

#Region "StokGC Yansıtma işlemleri"
    ''' <summary>
    ''' Deletes one saved line of the loaded document. When the stock card's a_reftip is "A", its
    ''' linked stkhdet rows are deleted too. Both the header and the line must have a type and id.
    ''' The line itself stays in StokGC_Satirlari. Returns True after the checks even if the delete
    ''' fails, and does nothing for types other than 1 and 6.
    ''' </summary>
    Public Function StokGC_Satir_Sil(ByVal Sat As Veri_Detay) As Boolean
        Dim SQL_tablo As New DataTable
        Dim SQL_str As String = ""
        Dim BNO As Long = 0
        Dim i As Long = 0
        ' SIRKAN holds the stock card looked up for the line's stock id. Its id is passed to
        ' stok_yansit and its a_reftip decides the extra delete below.
        Dim SIRKAN As New STOK_BILGI

        ' A header with a_tur or a_id at 0 means no document is loaded, for example after
        ' StokGC_Bul failed and cleared it. Without this check the deletes below would be built
        ' with a zero id.
        If (StokGC_Baslik.a_tur = 0) Or (StokGC_Baslik.a_id = 0) Then
            Hata_text = "Satırı Silinecek Evrak Seçilmemiş."
            Return False
        End If

        ' The line must be a stored row with its own type and id. A line added through
        ' StokGC_Satir_Ekle to a document that was never saved still has a_id 0, so it is rejected
        ' here before any SQL is built.
        If (Sat.a_tur = 0) Or (Sat.a_id = 0) Then
            Hata_text = "Satırı Silinecek Evrak Seçilmemiş."
            Return False
        End If

        ' The type tested is the header's, while the delete below addresses the row through the
        ' line's own a_tur, a_id and a_sira. For a line loaded by StokGC_Bul these normally agree
        ' with the header.
        Select Case StokGC_Baslik.a_tur
            Case 1, 6
                ' The card is emptied before BUL fills it for this line's stock, so the id read
                ' from SKART after BUL belongs to this lookup.
                SIRKAN.BOSALT()
                ' The stock card supplies the id passed to stok_yansit and the a_reftip that
                ' decides whether linked rows are removed too.
                SIRKAN.BUL(Sat.a_stok_id)

                SQL_str = ""
                ' The row is addressed by its own a_tur, a_id and a_sira, so only this one line is
                ' removed. a_sira is the key that StokGC_Ekle or StokGC_Guncelle gave the row when
                ' it was written.
                SQL_str = "DELETE FROM " & KUL.tper & "stkhdet"
                SQL_str = SQL_str & " WHERE a_tur = " & Sat.a_tur & " AND a_id = " & Sat.a_id & " AND a_sira = " & Sat.a_sira & ""
                ' stok_yansit reads the saved rows: reverse this stock's rows, delete the line, re-apply the rest.
                stok_yansit(CLng(SIRKAN.SKART.S00_id), 1)
                ' The delete runs between the two stok_yansit calls. The reversal before it still
                ' sees the row, and the re-application after it no longer does.
                SQL_KOS(SQL_str, False)
                ' Example: the document holds two rows of this stock with quantities 5 and 3, and
                ' the 3 row is deleted. The reversal takes off 8 and the re-application puts back
                ' 5, so the stock moves by exactly the deleted 3.
                stok_yansit(CLng(SIRKAN.SKART.S00_id), -1)

                ' Linked rows point back at this line through an a_refsira equal to its a_sira.
                If SIRKAN.SKART.S43_a_reftip = "A" Then
                    ' The match is on a_refsira within the same document type and id, so every row
                    ' linked to this line is removed, whatever stock it carries.
                    SQL_str = "DELETE FROM " & KUL.tper & "stkhdet"
                    SQL_str = SQL_str & " WHERE (a_tur = " & Sat.a_tur & ") AND (a_id = " & Sat.a_id & ") AND (a_refsira = " & Sat.a_sira & ")"
                    SQL_KOS(SQL_str, False)
                End If
        End Select


        ' Callers that keep working on this object should also drop the line from
        ' StokGC_Satirlari. Otherwise a later StokGC_Guncelle finds it with x_statu 1 and issues
        ' an update for a row that is no longer stored.
        Return True
    End Function
    ''' <summary>
    ''' Adds a line to the in-memory list only. Nothing is saved until StokGC_Ekle or
    ''' StokGC_Guncelle runs. Fails with a message box when the header has no type, and silently
    ''' when the stock card is not found.
    ''' </summary>
    Public Function StokGC_Satir_Ekle(ByVal Sat As Veri_Detay) As Boolean

        ' StokGC_Turu reads a_tur, so the header needs at least its type before lines can be
        ' added. Its id may still be 0 at this point.
        If StokGC_Baslik.StokGC_Turu = 0 Then
            MKUTU("StokGC Başlık Türü Belirtilmemiş.", "T", "Hata")
            Return False
        End If

        Dim Skt As New STOK_BILGI
        ' The card lookup decides the result. On this failure path neither Hata_text nor a message
        ' box is set, so the caller only sees False.
        If Not Skt.BUL(Sat.Stok_Id) Then
            Return False
        End If

        ' The line is tied to the header's type and id. On a header not yet saved the id is 0, and
        ' it is filled in on insert.
        Sat.a_tur = StokGC_Baslik.StokGC_Turu
        Sat.a_id = StokGC_Baslik.StokGC_Id
        ' a_fattur and a_fatid link the line to this document. StokGC_Bul later finds lines by
        ' these two fields, not by a_tur and a_id.
        Sat.a_fattur = StokGC_Baslik.StokGC_Turu
        Sat.a_fatid = StokGC_Baslik.StokGC_Id

        ' The unit quantity defaults to 1 and the unit to "Adet". StokGC_Satir_Hesapla builds
        ' a_mik from this quantity, so a line added without a quantity counts as one unit.
        If Sat.Satir_Islem_Birim_Miktari = 0 Then Sat.Satir_Islem_Birim_Miktari = 1
        ' Trim means a unit made only of spaces also receives the default.
        If Trim(Sat.Satir_Islem_Birimi) = "" Then Sat.Satir_Islem_Birimi = "Adet"
        ' An empty description takes the stock card's name.
        If Sat.Satir_Aciklamasi = "" Then Sat.Satir_Aciklamasi = Skt.SKART.S02_adi

        ' The caller's own object is added, not a copy, so later changes made through the caller's
        ' reference show up in the list. x_statu stays 0, so StokGC_Guncelle inserts this line
        ' instead of updating it.
        StokGC_Satirlari.Add(Sat)

        Return True
    End Function
    ''' <summary>
    ''' Loads the header and lines of document Tur/Id into this object, for types 1 and 6. When the
    ''' header is missing it clears the header and returns False, leaving StokGC_Satirlari as it
    ''' was. Other types return False with nothing changed.
    ''' </summary>
    Public Function StokGC_Bul(Tur As Long, Id As Long) As Boolean
        Dim SQL_str As String = ""
        Dim I As Long = 0
        Dim SQL_tbl As New DataTable
        ' fisa receives the line rows, and SQL_tbl the single header row.
        Dim fisa As New DataTable
        Dim Okun_Sat As Veri_Detay

        ' Any type other than 1 and 6 skips straight to the final Return False. The header and the
        ' list are then left exactly as they were.
        Select Case Tur
            Case 1, 6

                ' Every column listed here must exist in stkhmas. Header fields that are not
                ' listed, such as a_gc, a_fatbag or a_gisktur, keep whatever value they held
                ' before this call.
                SQL_str = "SELECT   a_tur, a_id, a_kod, a_bno, a_ack, a_tarih, a_irsaliye, a_irsaliyetar, a_vadetarihi, "
                SQL_str = SQL_str & " a_cari_id, a_ambar_id, a_oplan_id, a_giskonto, a_isktop, a_kdvtop, a_otvtop, "
                SQL_str = SQL_str & " a_tuttop, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_kesin, "
                SQL_str = SQL_str & " a_ciktur, a_fcari, a_fadres1, a_fadres2, a_fvno, a_fvda, a_ka, a_personel, "
                SQL_str = SQL_str & " a_fattur, a_katur, a_kayer, a_taksay, a_komtut, a_dkatur, a_dkayer, a_dtaksay, a_harpuan, "
                SQL_str = SQL_str & " a_kdvtevora, a_kdvtevtut, a_indirtop, a_masraftop, a_kdvyuv, a_yer, "
                SQL_str = SQL_str & " a_yerid, a_yertur, a_oivt, a_adresid, a_sipno, a_did, a_dtut, a_dkur, a_kalisktop, a_sube_id, a_var_id, a_fl_id"
                SQL_str = SQL_str & " FROM " & KUL.tper & "stkhmas"

                SQL_str = SQL_str & " WHERE "
                ' Tur and Id are numbers, so they go into the SQL text without quotes.
                SQL_str = SQL_str & " a_tur = " & Tur & "  "
                SQL_str = SQL_str & " AND a_id  = " & Id & "  "

                SQL_tbl = SQL_TABLO(SQL_str, "T", False, False, False)

                If SQL_tbl.Rows.Count = 0 Then
                    ' After this call the header's a_tur and a_id are 0, which makes StokGC_Sil,
                    ' StokGC_Guncelle and StokGC_Satir_Sil refuse to run on this object.
                    StokGC_Baslik_Temizle()
                    Return False
                End If

                ' Only row 0 is read, because a_tur and a_id together are expected to pick a
                ' single header. Long fields are read with NULN, Double fields with NULD, and text
                ' fields, dates included, with NULA.
                StokGC_Baslik.a_tur = NULN(SQL_tbl, 0, "a_tur")
                StokGC_Baslik.a_id = NULN(SQL_tbl, 0, "a_id")
                StokGC_Baslik.a_kod = NULA(SQL_tbl, 0, "a_kod")
                StokGC_Baslik.a_bno = NULA(SQL_tbl, 0, "a_bno")
                StokGC_Baslik.a_ack = NULA(SQL_tbl, 0, "a_ack")
                ' Dates come back as stored text. StokGC_Ekle and StokGC_Guncelle pass them
                ' through TTAR.TR2UK again when they write them.
                StokGC_Baslik.a_tarih = NULA(SQL_tbl, 0, "a_tarih")
                StokGC_Baslik.a_irsaliye = NULA(SQL_tbl, 0, "a_irsaliye")
                StokGC_Baslik.a_irsaliyetar = NULA(SQL_tbl, 0, "a_irsaliyetar")
                StokGC_Baslik.a_vadetarihi = NULA(SQL_tbl, 0, "a_vadetarihi")
                StokGC_Baslik.a_cari_id = NULN(SQL_tbl, 0, "a_cari_id")
                StokGC_Baslik.a_ambar_id = NULN(SQL_tbl, 0, "a_ambar_id")
                StokGC_Baslik.a_oplan_id = NULN(SQL_tbl, 0, "a_oplan_id")
                ' a_giskonto is the header discount amount that Genel_Iskontosu exposes. A loaded
                ' document therefore brings its stored amount into the next StokGC_Hesapla, which
                ' spreads it over the lines again. For example, a stored amount of 54 is spread
                ' anew before an update.
                StokGC_Baslik.a_giskonto = NULD(SQL_tbl, 0, "a_giskonto")
                StokGC_Baslik.a_isktop = NULD(SQL_tbl, 0, "a_isktop")
                StokGC_Baslik.a_kdvtop = NULD(SQL_tbl, 0, "a_kdvtop")
                StokGC_Baslik.a_otvtop = NULD(SQL_tbl, 0, "a_otvtop")
                StokGC_Baslik.a_tuttop = NULD(SQL_tbl, 0, "a_tuttop")
                StokGC_Baslik.a_cuser = NULN(SQL_tbl, 0, "a_cuser")
                StokGC_Baslik.a_cdate = NULA(SQL_tbl, 0, "a_cdate")
                StokGC_Baslik.a_ctime = NULA(SQL_tbl, 0, "a_ctime")
                StokGC_Baslik.a_muser = NULN(SQL_tbl, 0, "a_muser")
                StokGC_Baslik.a_mdate = NULA(SQL_tbl, 0, "a_mdate")
                StokGC_Baslik.a_mtime = NULA(SQL_tbl, 0, "a_mtime")
                StokGC_Baslik.a_bloke = NULN(SQL_tbl, 0, "a_bloke")
                ' a_kesin decides whether StokGC_Guncelle will accept this document later. Any
                ' non-zero value loaded here blocks the update.
                StokGC_Baslik.a_kesin = NULN(SQL_tbl, 0, "a_kesin")
                StokGC_Baslik.a_ciktur = NULA(SQL_tbl, 0, "a_ciktur")
                StokGC_Baslik.a_fcari = NULA(SQL_tbl, 0, "a_fcari")
                StokGC_Baslik.a_fadres1 = NULA(SQL_tbl, 0, "a_fadres1")
                StokGC_Baslik.a_fadres2 = NULA(SQL_tbl, 0, "a_fadres2")
                StokGC_Baslik.a_fvno = NULA(SQL_tbl, 0, "a_fvno")
                StokGC_Baslik.a_fvda = NULA(SQL_tbl, 0, "a_fvda")
                StokGC_Baslik.a_ka = NULA(SQL_tbl, 0, "a_ka")
                StokGC_Baslik.a_personel = NULN(SQL_tbl, 0, "a_personel")
                StokGC_Baslik.a_fattur = NULN(SQL_tbl, 0, "a_fattur")
                StokGC_Baslik.a_katur = NULN(SQL_tbl, 0, "a_katur")
                StokGC_Baslik.a_kayer = NULN(SQL_tbl, 0, "a_kayer")
                StokGC_Baslik.a_taksay = NULN(SQL_tbl, 0, "a_taksay")
                StokGC_Baslik.a_komtut = NULD(SQL_tbl, 0, "a_komtut")
                StokGC_Baslik.a_dkatur = NULN(SQL_tbl, 0, "a_dkatur")
                StokGC_Baslik.a_dkayer = NULN(SQL_tbl, 0, "a_dkayer")
                StokGC_Baslik.a_dtaksay = NULN(SQL_tbl, 0, "a_dtaksay")
                StokGC_Baslik.a_harpuan = NULD(SQL_tbl, 0, "a_harpuan")
                StokGC_Baslik.a_kdvtevora = NULD(SQL_tbl, 0, "a_kdvtevora")
                StokGC_Baslik.a_kdvtevtut = NULD(SQL_tbl, 0, "a_kdvtevtut")
                StokGC_Baslik.a_indirtop = NULD(SQL_tbl, 0, "a_indirtop")
                StokGC_Baslik.a_masraftop = NULD(SQL_tbl, 0, "a_masraftop")
                StokGC_Baslik.a_kdvyuv = NULD(SQL_tbl, 0, "a_kdvyuv")
                StokGC_Baslik.a_yer = NULA(SQL_tbl, 0, "a_yer")
                StokGC_Baslik.a_yerid = NULN(SQL_tbl, 0, "a_yerid")
                StokGC_Baslik.a_yertur = NULN(SQL_tbl, 0, "a_yertur")
                StokGC_Baslik.a_oivt = NULD(SQL_tbl, 0, "a_oivt")
                StokGC_Baslik.a_adresid = NULN(SQL_tbl, 0, "a_adresid")
                StokGC_Baslik.a_sipno = NULA(SQL_tbl, 0, "a_sipno")
                StokGC_Baslik.a_did = NULN(SQL_tbl, 0, "a_did")
                StokGC_Baslik.a_dtut = NULD(SQL_tbl, 0, "a_dtut")
                StokGC_Baslik.a_dkur = NULD(SQL_tbl, 0, "a_dkur")
                StokGC_Baslik.a_kalisktop = NULD(SQL_tbl, 0, "a_kalisktop")
                StokGC_Baslik.a_sube_id = NULN(SQL_tbl, 0, "a_sube_id")
                StokGC_Baslik.a_var_id = NULN(SQL_tbl, 0, "a_var_id")
                StokGC_Baslik.a_fl_id = NULN(SQL_tbl, 0, "a_fl_id")

                SQL_str = ""
                ' a_gc is not among the columns read, so loaded lines keep the empty a_gc of a new
                ' Veri_Detay. The stored row's direction is not available on the line objects.
                SQL_str = "SELECT  a_tur, a_id, a_sira, a_sirano, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isk1, a_isk2, a_isktut, a_otv, a_otvtut, a_tutar, a_ack, "
                SQL_str = SQL_str + _
                            " a_durum, a_perid, a_atar, a_bloke, a_kesin, a_did, a_dtut, a_dkur, a_indirim, a_masraf, a_isk3, a_isk4, a_isk5, a_masmer, a_masyer, a_fatfiyat, a_fateh, a_fattur,"
                SQL_str = SQL_str + _
                            " a_fatid, a_sbrm, a_sbrmcrp, a_sbrmmik, a_sbrmfiy, a_oivy, a_oivt, a_gsisko, a_gsiskt, a_refsira, a_sube_id, a_asorti_id, a_asorti_mik, a_barkod"
                SQL_str = SQL_str & " FROM " & KUL.tper & "stkhdet"

                SQL_str = SQL_str & " WHERE "
                ' Lines are matched on a_fattur/a_fatid, the document they are linked to, rather
                ' than on their own a_tur/a_id.
                SQL_str = SQL_str & " a_fattur = " & Tur & "  "
                SQL_str = SQL_str & " AND a_fatid  = " & Id & "  "

                fisa = SQL_TABLO(SQL_str, "T", False, False, False)
                ' Clearing here, after the header was found, drops any unsaved lines that were
                ' added to this object before the load.
                StokGC_Satirlari.Clear()

                ' The query has no ORDER BY, so the list follows whatever order the database
                ' returns, which need not follow a_sira.
                For I = 0 To fisa.Rows.Count - 1

                    ' A fresh object is created for each row, so entries in the list never share
                    ' state.
                    Okun_Sat = New Veri_Detay

                    ' x_statu 1 marks the line as already saved, so StokGC_Guncelle updates it
                    ' instead of inserting it.
                    Okun_Sat.x_statu = 1
                    Okun_Sat.a_tur = NULN(fisa, I, "a_tur")
                    Okun_Sat.a_id = NULN(fisa, I, "a_id")
                    Okun_Sat.a_sira = NULN(fisa, I, "a_sira")
                    Okun_Sat.a_sirano = NULN(fisa, I, "a_sirano")
                    Okun_Sat.a_tarih = NULA(fisa, I, "a_tarih")
                    Okun_Sat.a_cari_id = NULN(fisa, I, "a_cari_id")
                    Okun_Sat.a_stok_id = NULN(fisa, I, "a_stok_id")
                    Okun_Sat.a_ambar_id = NULN(fisa, I, "a_ambar_id")
                    Okun_Sat.a_mik = NULD(fisa, I, "a_mik")
                    Okun_Sat.a_brmfiy = NULD(fisa, I, "a_brmfiy")
                    Okun_Sat.a_kdv = NULD(fisa, I, "a_kdv")
                    Okun_Sat.a_kdvtut = NULD(fisa, I, "a_kdvtut")
                    Okun_Sat.a_isk = NULD(fisa, I, "a_isk")
                    Okun_Sat.a_isk1 = NULD(fisa, I, "a_isk1")
                    Okun_Sat.a_isk2 = NULD(fisa, I, "a_isk2")
                    Okun_Sat.a_isktut = NULD(fisa, I, "a_isktut")
                    Okun_Sat.a_otv = NULD(fisa, I, "a_otv")
                    Okun_Sat.a_otvtut = NULD(fisa, I, "a_otvtut")
                    Okun_Sat.a_tutar = NULD(fisa, I, "a_tutar")
                    Okun_Sat.a_ack = NULA(fisa, I, "a_ack")
                    Okun_Sat.a_durum = NULA(fisa, I, "a_durum")
                    Okun_Sat.a_perid = NULN(fisa, I, "a_perid")
                    Okun_Sat.a_atar = NULA(fisa, I, "a_atar")
                    Okun_Sat.a_bloke = NULN(fisa, I, "a_bloke")
                    Okun_Sat.a_kesin = NULN(fisa, I, "a_kesin")
                    Okun_Sat.a_did = NULN(fisa, I, "a_did")
                    Okun_Sat.a_dtut = NULD(fisa, I, "a_dtut")
                    Okun_Sat.a_dkur = NULD(fisa, I, "a_dkur")
                    Okun_Sat.a_indirim = NULD(fisa, I, "a_indirim")
                    Okun_Sat.a_masraf = NULD(fisa, I, "a_masraf")
                    Okun_Sat.a_isk3 = NULD(fisa, I, "a_isk3")
                    Okun_Sat.a_isk4 = NULD(fisa, I, "a_isk4")
                    Okun_Sat.a_isk5 = NULD(fisa, I, "a_isk5")
                    Okun_Sat.a_masmer = NULN(fisa, I, "a_masmer")
                    Okun_Sat.a_masyer = NULN(fisa, I, "a_masyer")
                    Okun_Sat.a_fatfiyat = NULD(fisa, I, "a_fatfiyat")
                    Okun_Sat.a_fateh = NULA(fisa, I, "a_fateh")
                    Okun_Sat.a_fattur = NULN(fisa, I, "a_fattur")
                    Okun_Sat.a_fatid = NULN(fisa, I, "a_fatid")
                    Okun_Sat.a_sbrm = NULA(fisa, I, "a_sbrm")
                    Okun_Sat.a_sbrmcrp = NULD(fisa, I, "a_sbrmcrp")
                    Okun_Sat.a_sbrmmik = NULD(fisa, I, "a_sbrmmik")
                    Okun_Sat.a_sbrmfiy = NULD(fisa, I, "a_sbrmfiy")
                    Okun_Sat.a_oivy = NULD(fisa, I, "a_oivy")
                    Okun_Sat.a_oivt = NULD(fisa, I, "a_oivt")
                    Okun_Sat.a_gsisko = NULD(fisa, I, "a_gsisko")
                    Okun_Sat.a_gsiskt = NULD(fisa, I, "a_gsiskt")
                    ' These two are read through NULD and converted with CLng, which rounds half
                    ' to even. For example, 2.5 becomes 2 and 3.5 becomes 4.
                    Okun_Sat.a_refsira = CLng(NULD(fisa, I, "a_refsira"))
                    Okun_Sat.a_sube_id = CLng(NULD(fisa, I, "a_sube_id"))
                    Okun_Sat.a_asorti_id = NULN(fisa, I, "a_asorti_id")
                    Okun_Sat.a_asorti_mik = NULN(fisa, I, "a_asorti_mik")
                    Okun_Sat.a_barkod = NULA(fisa, I, "a_barkod")
                    StokGC_Satirlari.Add(Okun_Sat)
                Next I

                ' True is returned even when no lines were found, so a document without lines
                ' loads with an empty list.
                Return True
        End Select

        Return False
    End Function
    ''' <summary>
    ''' Deletes the loaded document. It reverses the stock first, then removes the lines, header,
    ''' notes and stokparti rows. StokGC_Bul must be called first, because the stock reversal walks
    ''' StokGC_Satirlari. Returns True once the checks pass, whether or not each delete succeeded.
    ''' It also returns True for types other than 1 and 6, where nothing is deleted.
    ''' </summary>
    Public Function StokGC_Sil() As Boolean
        Dim Log_Text As String
        Dim Cari As XCari.Cari_Kartlar
        Dim SQL_tablo As New DataTable
        Dim Siltur_Text As String
        Dim SQL_str As String = ""
        Dim BNO As Long = 0
        Dim i As Long = 0
        Dim SIRKAN As New STOK_BILGI
        Cari = New XCari.Cari_Kartlar
        Siltur_Text = ""
        Log_Text = ""


        ' A header that was never loaded, or that was cleared by a failed StokGC_Bul, has a_tur or
        ' a_id at 0. In that case nothing is logged or deleted.
        If (StokGC_Baslik.a_tur = 0) Or _
            (StokGC_Baslik.a_id = 0) Then
            Hata_text = "Silinecek Evrak Seçilmemiş."
            Return False
        End If

        ' Deleting also needs the user's delete permission, in addition to a loaded document.
        If Not (KUL.PRM_Silme = XL_Evet) Then
            Hata_text = "Kayıt silme hakkınız yok."
            Return False
        End If


        ' The account is loaded only to put its code and name into the deletion log.
        Cari.Kayit_Bul_ID(StokGC_Baslik.a_cari_id)

        ' The type name for the log comes from the maxid table, looked up through VT_BILGI with
        ' the document type.
        Siltur_Text = VT_BILGI(KUL.tper & "maxid", "a_id", "a_adi", StokGC_Baslik.a_tur)

        ' The log and every delete run only for types 1 and 6. For other types the method reaches
        ' Return True having written nothing.
        Select Case StokGC_Baslik.a_tur
            Case 1, 6

                Log_Text = ""
                ' The log lists the type, id, operation and document numbers, date, account and
                ' the two totals, each on its own line and separated by vbCrLf.
                Log_Text = Log_Text & "Tür Id        : " & StokGC_Baslik.a_tur & vbCrLf
                Log_Text = Log_Text & "Tür Adı       : " & Siltur_Text & vbCrLf
                Log_Text = Log_Text & "Kayıt Id      : " & StokGC_Baslik.a_id & vbCrLf
                Log_Text = Log_Text & "İşlem No      : " & StokGC_Baslik.a_kod & vbCrLf
                Log_Text = Log_Text & "Belge Nosu    : " & StokGC_Baslik.a_bno & vbCrLf
                Log_Text = Log_Text & "İşlem Tarihi  : " & StokGC_Baslik.a_tarih & vbCrLf
                Log_Text = Log_Text & "Cari Id       : " & StokGC_Baslik.a_cari_id & vbCrLf
                Log_Text = Log_Text & "Cari Kodu     : " & Cari.Cari_Hesap_Kodu & vbCrLf
                Log_Text = Log_Text & "Cari Adı      : " & Cari.Cari_Hesap_Adi & vbCrLf
                Log_Text = Log_Text & " * Kdv Toplam : " & StokGC_Baslik.a_kdvtop & vbCrLf
                Log_Text = Log_Text & " * Gen Toplam : " & StokGC_Baslik.a_tuttop & vbCrLf
                ' The log entry is written before anything is removed, so it exists even if a
                ' later step fails.
                Sil_Log("Satış StokGCsı", "Silindi", StokGC_Baslik.a_tur, StokGC_Baslik.a_id, _
                         StokGC_Baslik.a_kod, StokGC_Baslik.a_bno, Siltur_Text, Log_Text)

                ' Stock is reversed while the rows still exist, because stok_yansit reads the
                ' quantities from stkhdet; it takes all rows of a stock, so it runs once per stock.
                Satir_Stoklari_Yansit(1)

                ' All lines of the document are removed in one statement, matched by the header's
                ' a_tur and a_id. This runs after the stock reversal that still needed them.
                SQL_str = "DELETE FROM " & KUL.tper & "stkhdet"
                SQL_str = SQL_str & " WHERE a_tur = " & StokGC_Baslik.a_tur & " AND a_id = " & StokGC_Baslik.a_id & ""
                SQL_KOS(SQL_str, False)

                ' The header row is removed after its lines.
                SQL_str = "DELETE FROM " & KUL.tper & "stkhmas"
                SQL_str = SQL_str & " WHERE a_tur = " & StokGC_Baslik.a_tur & " AND a_id = " & StokGC_Baslik.a_id & ""
                SQL_KOS(SQL_str, False)

                ' Notes stored under the same type and id are removed together with the document.
                SQL_str = "DELETE FROM " & KUL.tper & "nots"
                SQL_str = SQL_str & " WHERE a_tur = " & StokGC_Baslik.a_tur & " AND a_id = " & StokGC_Baslik.a_id & ""
                SQL_KOS(SQL_str, False)
                '---
                SQL_str = ""
                ' stokparti is addressed with the KUL.tfrm prefix, unlike the other tables here,
                ' which use KUL.tper.
                SQL_str = "DELETE FROM " & KUL.tfrm & "stokparti"
                SQL_str = SQL_str & " WHERE "
                SQL_str = SQL_str & " (a_tur = " & StokGC_Baslik.a_tur & ") AND "
                SQL_str = SQL_str & " (a_id = " & StokGC_Baslik.a_id & ")"
                SQL_KOS(SQL_str, False)

        End Select

        Return True
    End Function

    ''' <summary>
    ''' Inserts the header and its lines as a new document and applies their stock movement. Type 1
    ''' writes an exit ('C') document and type 6 an entry ('G'). Returns the new a_id, or 0 with
    ''' nothing saved when the depot is missing or the header insert fails. Other types also return
    ''' 0.
    ''' </summary>
    Public Function StokGC_Ekle() As Long
        Dim SQL_str As String = ""
        Dim SIRKAN As STOK_BILGI
        Dim Deger As Long = 0
        SIRKAN = New STOK_BILGI

        ' Totals must be final before the header insert, which writes them as they stand.
        StokGC_Hesapla()

        ' a_tur picks the direction and the id series. The two branches below differ in a_gc, in
        ' the TSAY method that supplies the id and in how a failed header insert sets Hata_text.
        Select Case StokGC_Baslik.a_tur
            Case 1
                ' a_gc is set on the header and written into the stkhmas row and into every line
                ' row inserted below.
                StokGC_Baslik.a_gc = "C"
                ' a_id is assigned here, so any id already on the header is replaced and a second
                ' call creates a second document.
                StokGC_Baslik.a_id = TSAY.MAX_FIS_SC(StokGC_Baslik.a_tur, 1)
                If StokGC_Baslik.a_kod = "" Then
                    ' The default operation number is the user code followed by the new id, for
                    ' example "7-152". The document number then defaults to the same text.
                    StokGC_Baslik.a_kod = Val(KUL.KOD) & "-" & StokGC_Baslik.a_id
                End If
                If StokGC_Baslik.a_bno = "" Then
                    StokGC_Baslik.a_bno = StokGC_Baslik.a_kod
                End If
                ' This fill comes after the StokGC_Hesapla call at the top. A dispatch or due date
                ' that was copied from an empty a_tarih there stays empty, unless the depot branch
                ' below runs StokGC_Hesapla again.
                If StokGC_Baslik.a_tarih = "" Then StokGC_Baslik.a_tarih = TTAR.b

                ' A header without a depot takes the user's default depot. With neither set, the
                ' method stops before writing anything.
                If StokGC_Baslik.a_ambar_id = 0 Then
                    If Not KUL.ID_DEPO = 0 Then
                        ' StokGC_Hesapla runs again so that lines without a depot of their own
                        ' take the new header depot, and the dates it copies now see the filled
                        ' a_tarih.
                        StokGC_Baslik.a_ambar_id = KUL.ID_DEPO : StokGC_Hesapla()
                    Else
                        Hata_text = "Depo Seçilmemiş.  (StokGC_Baslik.a_ambar_id = 0)"
                        ' On this return, a_id already holds the value from TSAY.MAX_FIS_SC even
                        ' though no row was written.
                        Return 0
                    End If
                End If

                SQL_str = ""
                ' INSERT with a SELECT of constants and no FROM writes exactly one row, built from
                ' the values listed below in the same column order.
                SQL_str = "INSERT INTO " & KUL.tper & "stkhmas"
                SQL_str = SQL_str & " (a_tur, a_id, a_gc, a_fl_id, a_kod, a_bno, a_ack, a_adresid, a_tarih, a_cari_id, a_ambar_id, a_giskonto, a_isktop, a_kdvtop, a_tuttop, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_kesin, a_fcari, a_fadres1, a_fadres2, a_fvno, a_fvda, a_ka, a_irsaliye, a_irsaliyetar, a_vadetarihi, a_fattur, a_katur, a_kayer, a_taksay, a_dkatur, a_dkayer, a_dtaksay, a_harpuan, a_kdvtevora, a_kdvtevtut, a_otvtop, a_kdvyuv, a_oivt, a_sube_id, a_did, a_dkur, a_dtut) "
                SQL_str = SQL_str & " Select "
                SQL_str = SQL_str & " " & StokGC_Baslik.a_tur & " as a_tur,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_id & " as a_id,"
                ' a_gc goes in as a plain quoted literal and holds 'C' in this branch.
                SQL_str = SQL_str & " '" & StokGC_Baslik.a_gc & "' as a_gc,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_fl_id & " as a_fl_id,"

                ' Text goes through SQL_Metin inside N'...', so quotes in it are doubled and the
                ' value is sent as a Unicode literal.
                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_kod) & "' as a_kod,"
                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_bno) & "' as a_bno,"
                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_ack) & "' as a_ack,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_adresid & " as a_adresid,"
                ' TTAR.TR2UK converts the stored date text into the form written to the database.
                ' The two other header dates below are converted the same way.
                SQL_str = SQL_str & " N'" & TTAR.TR2UK(StokGC_Baslik.a_tarih) & "' as a_tarih,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_cari_id & " as a_cari_id,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_ambar_id & " as a_ambar_id,"

                SQL_str = SQL_str & " " & StokGC_Baslik.a_giskonto & " as a_giskonto,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_isktop & " as a_isktop,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_kdvtop & " as a_kdvtop,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_tuttop & " as a_tuttop,"

                ' The creator and modifier are both the current user code passed through Val, so a
                ' user code that does not start with a number gives 0.
                SQL_str = SQL_str & " " & Val(KUL.KOD) & " as a_cuser,"
                ' The creation and modification stamps are taken from the same clock reads, so on
                ' insert they show the same date and time.
                SQL_str = SQL_str & " N'" & TTAR.TR2UK(Now.ToShortDateString) & "' as a_cdate,"
                SQL_str = SQL_str & " N'" & Now.ToShortTimeString & "' as a_ctime,"

                SQL_str = SQL_str & " " & Val(KUL.KOD) & " as a_muser,"
                SQL_str = SQL_str & " N'" & TTAR.TR2UK(Now.ToShortDateString) & "' as a_mdate,"
                SQL_str = SQL_str & " N'" & Now.ToShortTimeString & "' as a_mtime,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_bloke & " as a_bloke,"
                ' a_kesin is always written as 0, so a newly inserted document is never approved,
                ' and StokGC_Guncelle will accept it.
                SQL_str = SQL_str & " 0 as a_kesin,"

                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_fcari) & "' as a_fcari,"
                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_fadres1) & "' as a_fadres1,"
                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_fadres2) & "' as a_fadres2,"
                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_fvno) & "' as a_fvno,"
                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_fvda) & "' as a_fvda,"
                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_ka) & "' as a_ka,"
                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_irsaliye) & "' as a_irsaliye,"
                SQL_str = SQL_str & " N'" & TTAR.TR2UK(StokGC_Baslik.a_irsaliyetar) & "' as a_irsaliyetar,"
                SQL_str = SQL_str & " N'" & TTAR.TR2UK(StokGC_Baslik.a_vadetarihi) & "' as a_vadetarihi,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_fattur & " as a_fattur,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_katur & " as a_katur,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_kayer & " as a_kayer,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_taksay & " as a_taksay,"

                SQL_str = SQL_str & " " & StokGC_Baslik.a_dkatur & " as a_dkatur,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_dkayer & " as a_dkayer,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_dtaksay & " as a_dtaksay,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_harpuan & " as a_harpuan,"

                SQL_str = SQL_str & " " & StokGC_Baslik.a_kdvtevora & " as a_kdvtevora,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_kdvtevtut & " as a_kdvtevtut,"

                SQL_str = SQL_str & " " & StokGC_Baslik.a_otvtop & " as a_otvtop,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_kdvyuv & " as a_kdvyuv,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_oivt & " as a_oivt,"
                ' A zero branch id is stored as NULL, not 0.
                If StokGC_Baslik.a_sube_id = 0 Then
                    SQL_str = SQL_str & "  Null As a_sube_id, "
                Else
                    SQL_str = SQL_str & "  " & StokGC_Baslik.a_sube_id & " as a_sube_id, "
                End If

                SQL_str = SQL_str & " " & StokGC_Baslik.a_did & " as a_did,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_dkur & " as a_dkur,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_dtut & " as a_dtut"
                If SQL_KOS(SQL_str) = True Then

                    ' Lines are written only after the header insert succeeds. A line whose stock
                    ' card is not found, or whose a_mik is 0, is skipped. a_sira comes from the
                    ' list position, so a skipped line leaves a gap in the numbering.
                    For Deger = 0 To StokGC_Satirlari.Count - 1
                        ' BUL is called for each line on the same STOK_BILGI object, and S00_id is
                        ' read straight after it for the filter.
                        SIRKAN.BUL(StokGC_Satirlari(Deger).a_stok_id)
                        ' Example: in a list of three lines where the second has a_mik 0, rows are
                        ' stored with a_sira 1 and 3, and nothing is written for the second line.
                        If (Val(SIRKAN.SKART.S00_id) <> 0) And (Not StokGC_Satirlari(Deger).a_mik = 0) Then

                            SQL_str = ""
                            SQL_str = "INSERT INTO " & KUL.tper & "stkhdet"
                            SQL_str = SQL_str & " (a_tur, a_id, a_gc, a_sira, a_sirano, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isk1, a_isk2, a_isk3, a_isk4, a_isk5, a_isktut, a_tutar, a_ack, a_otv, a_otvtut, a_perid, a_bloke, a_kesin, a_fattur, a_fatid, a_sbrm, a_sbrmcrp, a_sbrmmik, a_sbrmfiy,  "
                            SQL_str = SQL_str & "  a_oivy, a_oivt, a_indirim, a_gsisko, a_gsiskt, a_did, a_dtut, a_dkur, a_fatfiyat, a_sube_id, a_refsira, a_asorti_mik, a_asorti_id, a_barkod)"
                            SQL_str = SQL_str & " Select "
                            SQL_str = SQL_str & " " & StokGC_Baslik.a_tur & " as a_tur,"
                            ' Every row carries the header id just assigned. stok_yansit later
                            ' uses that id to find the rows whose stock it moves.
                            SQL_str = SQL_str & " " & StokGC_Baslik.a_id & " as a_id,"
                            SQL_str = SQL_str & " '" & StokGC_Baslik.a_gc & "' as a_gc,"
                            ' a_sira is the 1-based list position. a_sirano keeps an order number
                            ' set by the caller and otherwise equals a_sira.
                            SQL_str = SQL_str & " " & (Deger + 1) & " as a_sira,"
                            If Not StokGC_Satirlari(Deger).a_sirano = 0 Then
                                SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_sirano & " as a_sirano,"
                            Else
                                SQL_str = SQL_str & " " & (Deger + 1) & " as a_sirano,"
                            End If
                            SQL_str = SQL_str & " N'" & TTAR.TR2UK(StokGC_Baslik.a_tarih) & "' as a_tarih,"
                            ' Lines are stored with the header's account and date, not their own.
                            SQL_str = SQL_str & " " & StokGC_Baslik.a_cari_id & " as a_cari_id,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_stok_id & " as a_stok_id,"
                            ' The depot is the line's own. StokGC_Hesapla has already copied the
                            ' header depot into lines that had none.
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_ambar_id & " as a_ambar_id,"
                            ' a_mik is the value StokGC_Satir_Hesapla built from a_sbrmmik times
                            ' a_sbrmcrp, and it is the quantity stok_yansit moves.
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_mik & " as a_mik,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_brmfiy & " as a_brmfiy,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_kdv & " as a_kdv,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_kdvtut & " as a_kdvtut,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_isk & " as a_isk,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_isk1 & " as a_isk1,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_isk2 & " as a_isk2,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_isk3 & " as a_isk3,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_isk4 & " as a_isk4,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_isk5 & " as a_isk5,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_isktut & " as a_isktut,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_tutar & " as a_tutar,"
                            SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Satirlari(Deger).a_ack) & "' as a_ack,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_otv & " as a_otv,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_otvtut & " as a_otvtut,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_perid & " as a_perid,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_bloke & " as a_bloke,"
                            ' Lines are always inserted unapproved, whatever a_kesin holds on the
                            ' line object.
                            SQL_str = SQL_str & " 0 as a_kesin, "
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_fattur & " as a_fattur,"
                            ' Example: a new document given id 152 stores a_fatid 152 on each line
                            ' that arrived here with a_fatid 0, which is how StokGC_Bul finds
                            ' those lines again.
                            If Not StokGC_Satirlari(Deger).a_fatid = 0 Then
                                SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_fatid & " as a_fatid,"
                            Else
                                SQL_str = SQL_str & " " & StokGC_Baslik.a_id & " as a_fatid,"
                            End If
                            SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Satirlari(Deger).a_sbrm) & "' as a_sbrm,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_sbrmcrp & " as a_sbrmcrp,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_sbrmmik & " as a_sbrmmik,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_sbrmfiy & " as a_sbrmfiy,"

                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_oivy & " as a_oivy,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_oivt & " as a_oivt,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_indirim & " as a_indirim,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_gsisko & " as a_gsisko,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_gsiskt & " as a_gsiskt,"

                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_did & " as a_did,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_dtut & " as a_dtut,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_dkur & " as a_dkur,"

                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_fatfiyat & " As a_fatfiyat, "

                            ' Here the lines take the header's branch, not their own a_sube_id.
                            If StokGC_Baslik.a_sube_id = 0 Then
                                SQL_str = SQL_str & "  Null As a_sube_id, "
                            Else
                                SQL_str = SQL_str & "  " & StokGC_Baslik.a_sube_id & " as a_sube_id, "
                            End If

                            ' A zero a_refsira is stored as NULL. StokGC_Hesapla leaves lines with
                            ' a non-zero a_refsira out of the header totals.
                            If StokGC_Satirlari(Deger).a_refsira = 0 Then
                                SQL_str = SQL_str & "  Null As a_refsira ,"
                            Else
                                SQL_str = SQL_str & "  " & StokGC_Satirlari(Deger).a_refsira & " as a_refsira ,"
                            End If

                            ' The assortment fields and the barcode are written as they stand on
                            ' the line, with no default applied.
                            SQL_str = SQL_str & "  " & StokGC_Satirlari(Deger).a_asorti_mik & " as a_asorti_mik ,"
                            SQL_str = SQL_str & "  " & StokGC_Satirlari(Deger).a_asorti_id & " as a_asorti_id ,"

                            SQL_str = SQL_str & "  N'" & SQL_Metin(StokGC_Satirlari(Deger).a_barkod) & "' as a_barkod "

                            ' Stock moves after the loop, once per stock, because stok_yansit reads
                            ' all saved rows of that stock back.
                            SQL_KOS(SQL_str)

                        End If
                    Next Deger
                    ' Applying the movement runs once per distinct stock over the rows now stored,
                    ' so it books exactly the rows written above and none of the skipped lines.
                    Satir_Stoklari_Yansit(-1)
                    ' The header id is returned even if some line inserts failed.
                    Return StokGC_Baslik.a_id
                Else
                    Hata_text = "INSERT stkcdet"
                    Return 0
                End If
            ' Same steps as type 1, but the document is an entry ('G'), so stok_yansit books its
            ' lines as incoming stock.
            Case 6
                StokGC_Baslik.a_gc = "G"
                ' Entry documents draw their id from TSAY.MAX_FIS_SG instead of MAX_FIS_SC.
                StokGC_Baslik.a_id = TSAY.MAX_FIS_SG(StokGC_Baslik.a_tur, 1)
                If StokGC_Baslik.a_kod = "" Then
                    StokGC_Baslik.a_kod = Val(KUL.KOD) & "-" & StokGC_Baslik.a_id
                End If
                If StokGC_Baslik.a_bno = "" Then
                    StokGC_Baslik.a_bno = StokGC_Baslik.a_kod
                End If
                ' As in type 1, this date default comes after the first StokGC_Hesapla. Dates that
                ' call copied from an empty a_tarih stay empty unless the depot branch
                ' recalculates.
                If StokGC_Baslik.a_tarih = "" Then StokGC_Baslik.a_tarih = TTAR.b

                If StokGC_Baslik.a_ambar_id = 0 Then
                    If Not KUL.ID_DEPO = 0 Then
                        ' Recalculating here lets lines without a depot take the user's default
                        ' depot, which was just placed on the header.
                        StokGC_Baslik.a_ambar_id = KUL.ID_DEPO : StokGC_Hesapla()
                    Else
                        Hata_text = "Depo Seçilmemiş.  (StokGC_Baslik.a_ambar_id = 0)"
                        Return 0
                    End If
                End If

                SQL_str = ""
                SQL_str = "INSERT INTO " & KUL.tper & "stkhmas"
                SQL_str = SQL_str & " (a_tur, a_id, a_gc, a_fl_id, a_kod, a_bno, a_ack, a_adresid, a_tarih, a_cari_id, a_ambar_id, a_giskonto, a_isktop, a_kdvtop, a_tuttop, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_kesin, a_fcari, a_fadres1, a_fadres2, a_fvno, a_fvda, a_ka, a_irsaliye, a_irsaliyetar, a_vadetarihi, a_fattur, a_katur, a_kayer, a_taksay, a_dkatur, a_dkayer, a_dtaksay, a_harpuan, a_kdvtevora, a_kdvtevtut, a_otvtop, a_kdvyuv, a_oivt, a_sube_id, a_did, a_dkur, a_dtut) "
                SQL_str = SQL_str & " Select "
                SQL_str = SQL_str & " " & StokGC_Baslik.a_tur & " as a_tur,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_id & " as a_id,"
                SQL_str = SQL_str & " '" & StokGC_Baslik.a_gc & "' as a_gc,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_fl_id & " as a_fl_id,"

                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_kod) & "' as a_kod,"
                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_bno) & "' as a_bno,"
                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_ack) & "' as a_ack,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_adresid & " as a_adresid,"
                SQL_str = SQL_str & " N'" & TTAR.TR2UK(StokGC_Baslik.a_tarih) & "' as a_tarih,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_cari_id & " as a_cari_id,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_ambar_id & " as a_ambar_id,"

                SQL_str = SQL_str & " " & StokGC_Baslik.a_giskonto & " as a_giskonto,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_isktop & " as a_isktop,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_kdvtop & " as a_kdvtop,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_tuttop & " as a_tuttop,"

                SQL_str = SQL_str & " " & Val(KUL.KOD) & " as a_cuser,"
                SQL_str = SQL_str & " N'" & TTAR.TR2UK(Now.ToShortDateString) & "' as a_cdate,"
                SQL_str = SQL_str & " N'" & Now.ToShortTimeString & "' as a_ctime,"

                SQL_str = SQL_str & " " & Val(KUL.KOD) & " as a_muser,"
                SQL_str = SQL_str & " N'" & TTAR.TR2UK(Now.ToShortDateString) & "' as a_mdate,"
                SQL_str = SQL_str & " N'" & Now.ToShortTimeString & "' as a_mtime,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_bloke & " as a_bloke,"
                SQL_str = SQL_str & " 0 as a_kesin,"

                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_fcari) & "' as a_fcari,"
                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_fadres1) & "' as a_fadres1,"
                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_fadres2) & "' as a_fadres2,"
                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_fvno) & "' as a_fvno,"
                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_fvda) & "' as a_fvda,"
                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_ka) & "' as a_ka,"
                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_irsaliye) & "' as a_irsaliye,"
                SQL_str = SQL_str & " N'" & TTAR.TR2UK(StokGC_Baslik.a_irsaliyetar) & "' as a_irsaliyetar,"
                SQL_str = SQL_str & " N'" & TTAR.TR2UK(StokGC_Baslik.a_vadetarihi) & "' as a_vadetarihi,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_fattur & " as a_fattur,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_katur & " as a_katur,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_kayer & " as a_kayer,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_taksay & " as a_taksay,"

                SQL_str = SQL_str & " " & StokGC_Baslik.a_dkatur & " as a_dkatur,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_dkayer & " as a_dkayer,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_dtaksay & " as a_dtaksay,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_harpuan & " as a_harpuan,"

                SQL_str = SQL_str & " " & StokGC_Baslik.a_kdvtevora & " as a_kdvtevora,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_kdvtevtut & " as a_kdvtevtut,"

                SQL_str = SQL_str & " " & StokGC_Baslik.a_otvtop & " as a_otvtop,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_kdvyuv & " as a_kdvyuv,"

                SQL_str = SQL_str & " " & StokGC_Baslik.a_oivt & " as a_oivt,"
                If StokGC_Baslik.a_sube_id = 0 Then
                    SQL_str = SQL_str & "  Null As a_sube_id, "
                Else
                    SQL_str = SQL_str & "  " & StokGC_Baslik.a_sube_id & " as a_sube_id, "
                End If

                SQL_str = SQL_str & " " & StokGC_Baslik.a_did & " as a_did,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_dkur & " as a_dkur,"
                SQL_str = SQL_str & " " & StokGC_Baslik.a_dtut & " as a_dtut"

                ' From here the steps match type 1 line for line, with 'G' in a_gc, so stok_yansit
                ' later books the rows as incoming stock.
                If SQL_KOS(SQL_str) = True Then
                    For Deger = 0 To StokGC_Satirlari.Count - 1
                        SIRKAN.BUL(StokGC_Satirlari(Deger).a_stok_id)
                        If (Val(SIRKAN.SKART.S00_id) <> 0) And (Not StokGC_Satirlari(Deger).a_mik = 0) Then
                            SQL_str = ""
                            SQL_str = "INSERT INTO " & KUL.tper & "stkhdet"
                            SQL_str = SQL_str & " (a_tur, a_id, a_gc, a_sira, a_sirano, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isk1, a_isk2, a_isk3, a_isk4, a_isk5, a_isktut, a_tutar, a_ack, a_otv, a_otvtut, a_perid, a_bloke, a_kesin, a_fattur, a_fatid, a_sbrm, a_sbrmcrp, a_sbrmmik, a_sbrmfiy,  "
                            SQL_str = SQL_str & "  a_oivy, a_oivt, a_indirim, a_gsisko, a_gsiskt, a_did, a_dtut, a_dkur, a_fatfiyat, a_sube_id, a_refsira, a_asorti_mik, a_asorti_id, a_barkod)"
                            SQL_str = SQL_str & " Select "
                            SQL_str = SQL_str & " " & StokGC_Baslik.a_tur & " as a_tur,"
                            SQL_str = SQL_str & " " & StokGC_Baslik.a_id & " as a_id,"
                            SQL_str = SQL_str & " '" & StokGC_Baslik.a_gc & "' as a_gc,"
                            SQL_str = SQL_str & " " & (Deger + 1) & " as a_sira,"
                            If Not StokGC_Satirlari(Deger).a_sirano = 0 Then
                                SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_sirano & " as a_sirano,"
                            Else
                                SQL_str = SQL_str & " " & (Deger + 1) & " as a_sirano,"
                            End If
                            SQL_str = SQL_str & " N'" & TTAR.TR2UK(StokGC_Baslik.a_tarih) & "' as a_tarih,"
                            SQL_str = SQL_str & " " & StokGC_Baslik.a_cari_id & " as a_cari_id,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_stok_id & " as a_stok_id,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_ambar_id & " as a_ambar_id,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_mik & " as a_mik,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_brmfiy & " as a_brmfiy,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_kdv & " as a_kdv,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_kdvtut & " as a_kdvtut,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_isk & " as a_isk,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_isk1 & " as a_isk1,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_isk2 & " as a_isk2,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_isk3 & " as a_isk3,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_isk4 & " as a_isk4,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_isk5 & " as a_isk5,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_isktut & " as a_isktut,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_tutar & " as a_tutar,"
                            SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Satirlari(Deger).a_ack) & "' as a_ack,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_otv & " as a_otv,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_otvtut & " as a_otvtut,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_perid & " as a_perid,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_bloke & " as a_bloke,"
                            SQL_str = SQL_str & " 0 as a_kesin, "
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_fattur & " as a_fattur,"
                            If Not StokGC_Satirlari(Deger).a_fatid = 0 Then
                                SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_fatid & " as a_fatid,"
                            Else
                                SQL_str = SQL_str & " " & StokGC_Baslik.a_id & " as a_fatid,"
                            End If
                            SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Satirlari(Deger).a_sbrm) & "' as a_sbrm,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_sbrmcrp & " as a_sbrmcrp,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_sbrmmik & " as a_sbrmmik,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_sbrmfiy & " as a_sbrmfiy,"

                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_oivy & " as a_oivy,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_oivt & " as a_oivt,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_indirim & " as a_indirim,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_gsisko & " as a_gsisko,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_gsiskt & " as a_gsiskt,"

                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_did & " as a_did,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_dtut & " as a_dtut,"
                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_dkur & " as a_dkur,"

                            SQL_str = SQL_str & " " & StokGC_Satirlari(Deger).a_fatfiyat & " As a_fatfiyat, "

                            If StokGC_Baslik.a_sube_id = 0 Then
                                SQL_str = SQL_str & "  Null As a_sube_id, "
                            Else
                                SQL_str = SQL_str & "  " & StokGC_Baslik.a_sube_id & " as a_sube_id, "
                            End If

                            If StokGC_Satirlari(Deger).a_refsira = 0 Then
                                SQL_str = SQL_str & "  Null As a_refsira ,"
                            Else
                                SQL_str = SQL_str & "  " & StokGC_Satirlari(Deger).a_refsira & " as a_refsira ,"
                            End If

                            SQL_str = SQL_str & "  " & StokGC_Satirlari(Deger).a_asorti_mik & " as a_asorti_mik ,"
                            SQL_str = SQL_str & "  " & StokGC_Satirlari(Deger).a_asorti_id & " as a_asorti_id ,"

                            SQL_str = SQL_str & "  N'" & SQL_Metin(StokGC_Satirlari(Deger).a_barkod) & "' as a_barkod "

                            SQL_KOS(SQL_str)
                        End If
                    Next Deger
                    ' The movement is applied only over rows that were actually stored, once per
                    ' distinct stock in the list.
                    Satir_Stoklari_Yansit(-1)
                    Return StokGC_Baslik.a_id
                End If

                ' The header insert failed. For this type Hata_text is left as it was.
                Return 0
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Recomputes every derived amount of one line in place, from its unit quantity, unit price,
    ''' rates and exchange rate. SATIR is an index into StokGC_Satirlari and must be in range.
    ''' Worked example with no ÖTV, ÖİV or general discount: 2 units with multiplier 12 at 120 give
    ''' a_mik 24 and a_brmfiy 10, so the gross is 240. An a_isk of 10 takes 24. An a_isk1 of 5 takes
    ''' 5 percent of the remaining 216, which is 10.8, so the discounts total 34.8. KDV 20 on the
    ''' net of 205.2 is 41.04, and a_tutar is 240 + 41.04 - 34.8 = 246.24.
    ''' </summary>
    Public Sub StokGC_Satir_Hesapla(ByVal SATIR As Long)
        Dim BM As Double = 0 '  satır ana miktarı
        Dim BNT As Double = 0 '  satır ana birim fiyatı
        ' BA is the multiplier used in the divisor of the first branch below, for the four header
        ' types it names.
        Dim BA As Double = 0
        Dim BIR As Double = 0 '  kdv oranı
        Dim BLFT As Double = 0 '  iskonto 1 oranı
        Dim BAVD As Double = 0 '  iskonto 2 oranı
        Dim BMETD As Double = 0 '  iskonto 3 oranı
        Dim BISK3 As Double = 0 '  iskonto 4 oranı
        Dim BISK4 As Double = 0 '  iskonto 5 oranı
        Dim BISK5 As Double = 0 '  iskonto 6 oranı
        Dim BAVT As Double = 0 '  indirim tutarı
        Dim BMETO As Double = 0 '  genel iskonto oranı
        Dim BDT As Double = 0 '  ötv oranı
        Dim BOIVY As Double = 0 '  öiv oranı
        ' BNTT is the running gross that ends as gross plus ÖTV. BKT is the copy taken before
        ' kurus, which becomes the KDV base.
        Dim BNTT As Double = 0
        Dim BKT As Double = 0
        Dim BTRAT As Double = 0
        Dim BTRAD As Double = 0
        Dim BLVT As Double = 0
        Dim BKDVT As Double = 0
        Dim BOTVT As Double = 0
        Dim BLVTT As Double = 0
        Dim BFIS_ARMAT As Double = 0
        Dim BC As Double = 0 '  satır döviz kuru
        Dim BND As Double = 0 '  satır döviz tutarı

        ' A zero multiplier would turn the unit price division below into a division by zero, so
        ' it is forced to 1. That also makes a_mik equal a_sbrmmik.
        If StokGC_Satirlari(SATIR).a_sbrmcrp = 0 Then StokGC_Satirlari(SATIR).a_sbrmcrp = 1
        ' The rate divides a_tutar at the end, so a line with no rate is treated as local currency
        ' at rate 1.
        If StokGC_Satirlari(SATIR).a_dkur = 0 Then StokGC_Satirlari(SATIR).a_dkur = 1

        ' a_mik and a_brmfiy are always overwritten from the unit fields. A caller that sets only
        ' a_mik gets it replaced, which is why StokGC_Hesapla fills the unit fields from a_mik
        ' first. Example: 3 boxes of 6 at 60 give a_mik 18 and a_brmfiy 10.
        StokGC_Satirlari(SATIR).a_mik = StokGC_Satirlari(SATIR).a_sbrmmik * StokGC_Satirlari(SATIR).a_sbrmcrp
        StokGC_Satirlari(SATIR).a_brmfiy = StokGC_Satirlari(SATIR).a_sbrmfiy / StokGC_Satirlari(SATIR).a_sbrmcrp

        ' BC and BND take the line's rate and foreign amount. a_dtut is rebuilt from a_tutar and
        ' a_dkur at the end of this method.
        BC = StokGC_Satirlari(SATIR).a_dkur : BND = StokGC_Satirlari(SATIR).a_dtut
        BM = StokGC_Satirlari(SATIR).a_mik
        BNT = StokGC_Satirlari(SATIR).a_brmfiy
        ' All rates are percentages. An a_kdv of 20 means 20 percent of the KDV base.
        BIR = StokGC_Satirlari(SATIR).a_kdv
        BLFT = StokGC_Satirlari(SATIR).a_isk
        BAVD = StokGC_Satirlari(SATIR).a_isk1
        BMETD = StokGC_Satirlari(SATIR).a_isk2
        BISK3 = StokGC_Satirlari(SATIR).a_isk3
        BISK4 = StokGC_Satirlari(SATIR).a_isk4
        BISK5 = StokGC_Satirlari(SATIR).a_isk5
        BDT = StokGC_Satirlari(SATIR).a_otv
        BOIVY = StokGC_Satirlari(SATIR).a_oivy
        ' a_indirim is a fixed amount, not a rate. A non-zero value sends the calculation through
        ' the Else branch below, which turns it into the first rate.
        BAVT = StokGC_Satirlari(SATIR).a_indirim
        BMETO = StokGC_Satirlari(SATIR).a_gsisko
        ' BKT keeps the gross as it was before kurus is applied, and it is used for the KDV base
        ' further down. BNTT goes through kurus(…, 2) and is used for everything else.
        BNTT = BM * BNT : BKT = BNTT : BNTT = kurus(BNTT, 2)
        ' With no fixed discount amount, a_isk is used directly as the first rate.
        If BAVT = 0 Then
            ' Example: a gross of 500 with a_isk 4 gives a first discount of 20 and a remainder of
            ' 480, which the next rates apply to.
            BTRAT = BNTT / 100 * BLFT : BTRAT = kurus(BTRAT, 2)
            BTRAD = BNTT - BTRAT
        Else
            ' For header types 10, 12, 54 and 40 the rate is derived through the formula with BA.
            ' Headers of types 1 and 6, the only ones this class saves, take the Else branch.
            If (StokGC_Baslik.a_tur = 10) Or (StokGC_Baslik.a_tur = 12) Or (StokGC_Baslik.a_tur = 54) Or (StokGC_Baslik.a_tur = 40) Then
                If BNTT * BA / 100 = 0 Then
                    BLFT = 0
                Else
                    BLFT = BAVT / (BNTT * BA / 100)
                End If
            Else
                ' A zero gross would make the division below divide by zero, so the derived rate
                ' falls back to 0.
                If BNTT / 100 = 0 Then
                    BLFT = 0
                Else
                    ' Example: an a_indirim of 15 on a gross of 300 gives 15 / 3, a first rate of
                    ' 5 percent.
                    BLFT = BAVT / (BNTT / 100)
                End If
            End If

            ' The discount amount is then recomputed from the derived rate and passed through
            ' kurus(…, 2), the same way as a rate set directly.
            BTRAT = BNTT / 100 * BLFT : BTRAT = kurus(BTRAT, 2)
            BTRAD = BNTT - BTRAT
            ' A fixed discount amount is converted once into an equivalent first rate, stored in
            ' a_isk, and a_indirim is cleared. Later recalculations therefore work from the rate
            ' and do not convert again. Example: a_indirim 24 on a gross of 240 becomes an a_isk
            ' of 10.
            StokGC_Satirlari(SATIR).a_indirim = 0
            StokGC_Satirlari(SATIR).a_isk = BLFT
        End If
        ' Rates 2 to 6 compound. Each one applies to what is left after the earlier discounts, not
        ' to the gross. Example: 10 then 5 percent on 240 take 24 and then 10.8, a total of 34.8
        ' rather than 36. kurus(…, 2) is applied to the running discount after every step.
        BTRAT = BTRAT + (BTRAD / 100 * BAVD) : BTRAT = kurus(BTRAT, 2) : BTRAD = BNTT - BTRAT
        BTRAT = BTRAT + (BTRAD / 100 * BMETD) : BTRAT = kurus(BTRAT, 2) : BTRAD = BNTT - BTRAT
        BTRAT = BTRAT + (BTRAD / 100 * BISK3) : BTRAT = kurus(BTRAT, 2) : BTRAD = BNTT - BTRAT
        BTRAT = BTRAT + (BTRAD / 100 * BISK4) : BTRAT = kurus(BTRAT, 2) : BTRAD = BNTT - BTRAT
        BTRAT = BTRAT + (BTRAD / 100 * BISK5) : BTRAT = kurus(BTRAT, 2) : BTRAD = BNTT - BTRAT
        ' The general discount rate a_gsisko, written by Genel_Iskonto_Hesapla, applies to the net
        ' left after all six line discounts. Its amount is kept in a_gsiskt and is also counted in
        ' a_isktut. A zero rate resets a_gsiskt to 0.
        If Not BMETO = 0 Then
            ' Example: a net of 500 after the line discounts with an a_gsisko of 5 gives an
            ' a_gsiskt of 25.
            BLVT = BTRAD / 100 * BMETO : BLVT = kurus(BLVT, 2) : StokGC_Satirlari(SATIR).a_gsiskt = BLVT
        Else : BLVT = 0 : StokGC_Satirlari(SATIR).a_gsiskt = BLVT
        End If
        ' BTRAD now holds the net after every discount, line and general alike.
        BTRAD = BNTT - (BTRAT + BLVT)
        ' ÖTV and ÖİV are both taken on the net after line and general discounts.
        BOTVT = ((BNTT - (BTRAT + BLVT)) / 100) * BDT : BOTVT = kurus(BOTVT, 2)
        ' ÖİV is computed here but left out of the KDV base, and it is added to the total only at
        ' the end.
        BLVTT = ((BNTT - (BTRAT + BLVT)) / 100) * BOIVY : BLVTT = kurus(BLVTT, 2)
        ' ÖTV joins the gross here, so the KDV below is charged on a base that includes ÖTV.
        ' Example: a net of 205.2 with ÖTV 10 adds 20.52, and KDV 20 is then taken on 225.72.
        BNTT = BNTT + BOTVT : BKT = BKT + BOTVT
        ' The KDV base is BKT, the gross plus ÖTV, minus all discounts. ÖİV is not part of this
        ' base.
        BKDVT = ((BKT - (BTRAT + BLVT)) / 100) * BIR : BKDVT = kurus(BKDVT, 2)
        ' Line total = gross + ÖTV + KDV + ÖİV - all discounts.
        BFIS_ARMAT = ((BNTT + BKDVT + BLVTT) - (BTRAT + BLVT))
        ' x_stutar is the gross plus ÖTV before any discount. Genel_Iskonto_Hesapla sums it as the
        ' base for spreading the header discount.
        StokGC_Satirlari(SATIR).x_stutar = BNTT
        StokGC_Satirlari(SATIR).a_kdvtut = BKDVT
        StokGC_Satirlari(SATIR).a_isktut = BTRAT + BLVT
        ' a_tutar is in local currency. StokGC_Hesapla sums it into a_tuttop for lines without
        ' a_refsira.
        StokGC_Satirlari(SATIR).a_tutar = BFIS_ARMAT
        StokGC_Satirlari(SATIR).a_otvtut = BOTVT
        StokGC_Satirlari(SATIR).a_oivt = BLVTT
        ' The foreign-currency amount is the line total divided by the line's rate, and with rate
        ' 1 it equals a_tutar. Example: 246.24 at rate 2 gives 123.12.
        StokGC_Satirlari(SATIR).a_dtut = BFIS_ARMAT / StokGC_Satirlari(SATIR).a_dkur
        ' The foreign amount goes through kurus(…, 2) like the other amounts.
        StokGC_Satirlari(SATIR).a_dtut = kurus(StokGC_Satirlari(SATIR).a_dtut, 2)

    End Sub

    ''' <summary>
    ''' Turns the header discount amount (Genel_Iskontosu) into one rate, writes it to every line's
    ''' a_gsisko, then recalculates the lines so each carries its share in a_gsiskt. Does nothing
    ''' when the header amount is 0.
    ''' </summary>
    Public Sub Genel_Iskonto_Hesapla()
        Dim GISOR As Double
        Dim gktut_top As Double
        Dim tgtop As Double
        Dim GISKOR As Double
        Dim SIRKAN As STOK_BILGI
        Dim alfarisl1E As Double
        Dim gentop As Double
        Dim deger As Long = 0
        Dim SYY As String
        SIRKAN = New STOK_BILGI
        GISOR = 0
        gentop = 0
        tgtop = 0
        gktut_top = 0
        GISKOR = 0
        alfarisl1E = 0

        ' The calculation starts from the header amount, not from a rate. A negative amount is not
        ' rejected. It gives a negative rate, which raises the line totals instead of lowering
        ' them.
        GISOR = StokGC_Baslik.Genel_Iskontosu

        If Not GISOR = 0 Then

            ' Lines are calculated first, without the general discount, because the spreading base
            ' is summed from the x_stutar, a_kdvtut and a_isktut computed here.
            For deger = 0 To StokGC_Satirlari.Count - 1
                ' Zeroing first also clears rates left by an earlier spread, so the sums below are
                ' taken without any general discount.
                StokGC_Satirlari(deger).a_gsisko = 0
                StokGC_Satir_Hesapla(deger)
            Next

            '----------------------------------------------------------------------------------------
            '----------               Genel iskontonun detaylara bölünmesi                 ----------
            '----------------------------------------------------------------------------------------
            For deger = 0 To StokGC_Satirlari.Count - 1
                ' gentop sums gross plus ÖTV per line, tgtop the KDV and gktut_top the line
                ' discounts. Every line counts here, including lines with a_refsira that
                ' StokGC_Hesapla leaves out of the header totals.
                gentop += StokGC_Satirlari(deger).x_stutar
                tgtop += StokGC_Satirlari(deger).a_kdvtut
                gktut_top += StokGC_Satirlari(deger).a_isktut
            Next deger

            ' GISOR was read before the loop. SF5 zeroing the header amount on the first pass
            ' therefore does not change the rate for later lines, and every line gets the same
            ' value.
            For deger = 0 To StokGC_Satirlari.Count - 1
                ' With no positive gross the line rates are left alone, which also keeps the
                ' divisions below off a zero base.
                If (gentop > 0) Then
                    ' The Genel_Iskonto_Turu getter turns an empty type into F5, so an empty type
                    ' falls into the F5 case.
                    SYY = StokGC_Baslik.Genel_Iskonto_Turu
                    Select Case SYY
                        ' F5 spreads the amount over gross plus KDV less discounts. Example: gross
                        ' 1000, KDV 180, discounts 100 and a header amount of 54 give 54 × 100 /
                        ' 1080 = 5 percent.
                        Case "F5"
                            ' The division is done in Double, so a base of exactly 0 gives an
                            ' infinite rate rather than an exception.
                            GISKOR = GISOR * 100 / (gentop + tgtop - gktut_top)
                        ' SF5 spreads over gross less discounts only, so the same 54 becomes 6
                        ' percent of 900. The header amount is then set to 0, so a later call
                        ' finds Genel_Iskontosu at 0 and leaves the line rates as they are.
                        Case "SF5"
                            GISKOR = GISOR * 100 / (gentop - gktut_top)
                            StokGC_Baslik.Genel_Iskontosu = 0
                        Case Else
                            GISKOR = GISOR * 100 / (gentop + tgtop - gktut_top)
                    End Select


                    ' A zero rate leaves each line's earlier a_gsisko unchanged.
                    If Not GISKOR = 0 Then
                        alfarisl1E = GISKOR
                        ' The same rate is written to every line. Each line's share then follows
                        ' from its own net.
                        StokGC_Satirlari(deger).a_gsisko = alfarisl1E
                    End If

                End If
            Next deger

            '----------------------------------------------------------------------------------------
            '----------------  genel iskontoya göre detaylar yeniden hesaplanıyo --------------------
            '----------------------------------------------------------------------------------------

            For deger = 0 To StokGC_Satirlari.Count - 1
                ' The second pass applies the new rate. The rate is the same for every line, so
                ' each line's share is proportional to its own net after line discounts.
                StokGC_Satir_Hesapla(deger)
            Next deger
            '----------------------------------------------------------------------------------------

        End If
    End Sub
    ''' <summary>
    ''' Brings the whole document up to date before it is saved. It fills defaults from the header,
    ''' recalculates each line, spreads the general discount and then writes the header totals.
    ''' StokGC_Ekle and StokGC_Guncelle call it first, so hand-set values in computed fields are
    ''' replaced.
    ''' </summary>
    Public Sub StokGC_Hesapla()
        Dim SIRKAN As STOK_BILGI
        Dim BAVT, BKDVTT, BLVTT, BOTVT, BAVD As Double
        Dim deger As Long = 0
        SIRKAN = New STOK_BILGI
        Dim BUTFAT As Double

        ' Missing dispatch note and due dates default to the document date. If a_tarih is also
        ' empty, they stay empty.
        If StokGC_Baslik.a_irsaliyetar = "" Then StokGC_Baslik.a_irsaliyetar = StokGC_Baslik.a_tarih
        If StokGC_Baslik.a_vadetarihi = "" Then StokGC_Baslik.a_vadetarihi = StokGC_Baslik.a_tarih

        ' Defaults are filled line by line, just before each line is calculated, so
        ' StokGC_Satir_Hesapla always sees the header's account and a depot.
        For deger = 0 To StokGC_Satirlari.Count - 1
            ' Every line takes the header's account, whatever it held before.
            StokGC_Satirlari(deger).a_cari_id = StokGC_Baslik.a_cari_id
            ' A date already set on a line is kept, and only empty ones take the header date.
            If StokGC_Satirlari(deger).a_tarih = "" Then StokGC_Satirlari(deger).a_tarih = StokGC_Baslik.a_tarih
            If StokGC_Satirlari(deger).a_ambar_id = 0 Then StokGC_Satirlari(deger).a_ambar_id = StokGC_Baslik.a_ambar_id
            ' a_atar, the date exposed as Satir_Durum_Tarihi, also defaults to the header date.
            If StokGC_Satirlari(deger).a_atar = "" Then StokGC_Satirlari(deger).a_atar = StokGC_Baslik.a_tarih
            ' Lines not yet linked to a document are linked to this one. On a new document a_id is
            ' still 0 here, because StokGC_Ekle calls this before assigning the id. The insert
            ' then writes the header id wherever a_fatid is 0.
            If StokGC_Satirlari(deger).a_fattur = 0 Or StokGC_Satirlari(deger).a_fatid = 0 Then
                StokGC_Satirlari(deger).a_fattur = StokGC_Baslik.a_tur
                StokGC_Satirlari(deger).a_fatid = StokGC_Baslik.a_id
            End If

            ' BUL runs for every line on the same SIRKAN object, and the filter below reads S00_id
            ' straight after it.
            SIRKAN.BUL(StokGC_Satirlari(deger).a_stok_id)
            ' The defaults below apply only to lines whose stock card is found and whose a_mik is
            ' non-zero. Other lines are still calculated at the end of the loop.
            If (Val(SIRKAN.SKART.S00_id) <> 0) And (Not StokGC_Satirlari(deger).a_mik = 0) Then
                If StokGC_Satirlari(deger).a_did = 0 Then
                    ' Without a currency the rate is forced to 1. The a_dtut values set in this
                    ' block are recalculated by StokGC_Satir_Hesapla at the end of the loop.
                    StokGC_Satirlari(deger).a_dkur = 1
                    StokGC_Satirlari(deger).a_dtut = StokGC_Satirlari(deger).a_tutar
                Else
                    ' With a currency but no rate, a_dtut is set to 0 here. StokGC_Satir_Hesapla
                    ' then forces the rate to 1, so the line ends with a_dtut equal to a_tutar.
                    If StokGC_Satirlari(deger).a_dkur = 0 Then
                        StokGC_Satirlari(deger).a_dtut = 0
                    Else
                        StokGC_Satirlari(deger).a_dtut = StokGC_Satirlari(deger).a_tutar / StokGC_Satirlari(deger).a_dkur
                    End If

                End If

                ' A line filled through a_mik alone gets its unit from the stock card's base unit,
                ' with multiplier 1. StokGC_Satir_Hesapla rebuilds a_mik from a_sbrmmik ×
                ' a_sbrmcrp, so this keeps the same quantity.
                If StokGC_Satirlari(deger).a_sbrm = "" And Not StokGC_Satirlari(deger).a_mik = 0 Then
                    StokGC_Satirlari(deger).a_sbrm = SIRKAN.SKART.S03_birim
                    StokGC_Satirlari(deger).a_sbrmcrp = 1
                    StokGC_Satirlari(deger).a_sbrmmik = StokGC_Satirlari(deger).a_mik
                    StokGC_Satirlari(deger).a_sbrmfiy = StokGC_Satirlari(deger).a_brmfiy
                End If
                ' A line with a unit but no multiplier is handled the same way: multiplier 1, and
                ' the unit quantity and price taken from a_mik and a_brmfiy.
                If StokGC_Satirlari(deger).a_sbrmcrp = 0 And Not StokGC_Satirlari(deger).a_mik = 0 Then
                    StokGC_Satirlari(deger).a_sbrmcrp = 1
                    StokGC_Satirlari(deger).a_sbrmmik = StokGC_Satirlari(deger).a_mik
                    StokGC_Satirlari(deger).a_sbrmfiy = StokGC_Satirlari(deger).a_brmfiy
                End If
                ' This is reached only when a unit and a multiplier exist but no unit quantity,
                ' and the quantity is split back by the multiplier. Example: an a_mik of 24 with
                ' multiplier 12 gives 2 units at 12 times the base price.
                If StokGC_Satirlari(deger).a_sbrmmik = 0 And Not StokGC_Satirlari(deger).a_mik = 0 Then
                    StokGC_Satirlari(deger).a_sbrmmik = StokGC_Satirlari(deger).a_mik / StokGC_Satirlari(deger).a_sbrmcrp
                    StokGC_Satirlari(deger).a_sbrmfiy = StokGC_Satirlari(deger).a_brmfiy * StokGC_Satirlari(deger).a_sbrmcrp
                End If

                If StokGC_Satirlari(deger).a_ambar_id = 0 Then
                    StokGC_Satirlari(deger).a_ambar_id = StokGC_Baslik.a_ambar_id
                End If
            End If

            ' A line added through StokGC_Satir_Ekle reaches here with a_mik 0, skips the block
            ' above and gets its a_mik now from a_sbrmmik. A line with both at 0 ends with every
            ' amount 0.
            StokGC_Satir_Hesapla(deger)
        Next deger

        ' The running sums restart at 0 on each call, so the totals never accumulate across calls.
        BKDVTT = 0 : BAVT = 0 : BAVD = 0 : BOTVT = 0 : BLVTT = 0
        ' This must run after every line is calculated, because it sums the line figures.
        Genel_Iskonto_Hesapla()
        ' An empty document zeroes the totals here; the loop below would otherwise leave the
        ' previous ones in place.
        If StokGC_Satirlari.Count = 0 Then
            StokGC_Baslik.a_kdvtop = 0
            StokGC_Baslik.a_isktop = 0
            StokGC_Baslik.a_tuttop = 0
            StokGC_Baslik.a_otvtop = 0
            StokGC_Baslik.a_oivt = 0
        End If
        For deger = 0 To StokGC_Satirlari.Count - 1
            ' Only lines with no a_refsira count toward the totals; linked lines are carried but
            ' not summed. When lines exist but all of them have a_refsira set, the header totals
            ' keep their previous values.
            If StokGC_Satirlari(deger).a_refsira = 0 Then
                BKDVTT = BKDVTT + StokGC_Satirlari(deger).a_kdvtut
                BAVT = BAVT + StokGC_Satirlari(deger).a_isktut
                BAVD = BAVD + StokGC_Satirlari(deger).a_tutar
                BOTVT = BOTVT + StokGC_Satirlari(deger).a_otvtut
                BLVTT = BLVTT + StokGC_Satirlari(deger).a_oivt

                ' The header fields are written inside the loop, so after the last counted line
                ' they hold the full sums.
                StokGC_Baslik.a_kdvtop = BKDVTT
                StokGC_Baslik.a_isktop = BAVT
                StokGC_Baslik.a_tuttop = BAVD
                StokGC_Baslik.a_otvtop = BOTVT
                StokGC_Baslik.a_oivt = BLVTT
            End If
        Next deger

        ' This applies the KDV withholding. a_kdvtevora percent of the KDV total is taken off both
        ' the KDV total and the grand total. Example: KDV 180 at rate 50 removes 90, so a total of
        ' 1180 becomes 1090.
        If Not StokGC_Baslik.a_kdvtevora = 0 Then
            BUTFAT = 0
            ' Example: a KDV total of 200 with an a_kdvtevora of 30 gives 60, so the KDV total
            ' becomes 140 and the grand total drops by 60 as well.
            BUTFAT = BKDVTT / 100 * Val(StokGC_Baslik.a_kdvtevora)
            BKDVTT = BKDVTT - BUTFAT : BAVD = BAVD - BUTFAT
            StokGC_Baslik.a_kdvtop = BKDVTT
            StokGC_Baslik.a_tuttop = BAVD
        End If

    End Sub

    ''' <summary>
    ''' Saves changes to a loaded document that is not yet approved. It recalculates, updates the
    ''' header, updates lines with x_statu 1 and inserts the others. Lines removed from the list are
    ''' not deleted here; that goes through StokGC_Satir_Sil. Stock is reversed on the saved lines
    ''' before and posted on them after. Returns True once the checks pass, including for types
    ''' other than 1 and 6 and when the header update fails.
    ''' </summary>
    Public Function StokGC_Guncelle() As Boolean
        Dim SQL_tbl As New DataTable
        Dim Sira As Long
        Dim SQL_str As String = ""
        Sira = 0
        Dim SIRKAN As STOK_BILGI
        Dim deger As Long = 0
        SIRKAN = New STOK_BILGI

        ' The header must carry the id of a stored document, normally placed there by StokGC_Bul.
        If (StokGC_Baslik.a_tur = 0) Or _
            (StokGC_Baslik.a_id = 0) Then
            Hata_text = "Güncellenecek Evrak Seçilmemiş."
            Return False
        End If

        ' A document with a_kesin set counts as approved and is never rewritten here.
        If Not (StokGC_Baslik.a_kesin = 0) Then
            Hata_text = "Onaylı Evrak Güncellenemez."
            Return False
        End If

        ' Recalculation comes first, so the update below writes fresh line amounts and header
        ' totals.
        StokGC_Hesapla()

        ' Kayitli is a second instance loaded from the database, so the reversal runs on the
        ' stored rows and not on this object's edited lines.
        Dim Kayitli As New X_StokGC
        ' If the stored header is missing, StokGC_Bul clears Kayitli's header. The reversal then
        ' does nothing, because stok_yansit exits for a_tur 0.
        Kayitli.StokGC_Bul(StokGC_Baslik.a_tur, StokGC_Baslik.a_id)
        ' Example: a stored line of 5 that was edited to 8 is reversed by 5 here and posted as 8
        ' at the end, a net change of 3.
        Kayitli.Satir_Stoklari_Yansit(1)

        Select Case StokGC_Baslik.a_tur
            Case 1, 6
                '------------------------------------------- HMAS -------------------------------------------
                '--------------------------------------------------------------------------------------------
                SQL_str = ""
                ' Nearly every header column is rewritten from the object, so fields left at their
                ' defaults on this object overwrite the stored values.
                SQL_str = "UPDATE " & KUL.tper & "stkhmas"
                SQL_str = SQL_str & " SET "
                SQL_str = SQL_str & " a_kod         = N'" & SQL_Metin(StokGC_Baslik.a_kod) & "', "
                SQL_str = SQL_str & " a_bno         = N'" & SQL_Metin(StokGC_Baslik.a_bno) & "', "
                SQL_str = SQL_str & " a_ack         = N'" & SQL_Metin(StokGC_Baslik.a_ack) & "', "
                SQL_str = SQL_str & " a_tarih       = N'" & TTAR.TR2UK(StokGC_Baslik.a_tarih) & "', "
                SQL_str = SQL_str & " a_irsaliye    = N'" & SQL_Metin(StokGC_Baslik.a_irsaliye) & "', "
                SQL_str = SQL_str & " a_irsaliyetar = N'" & TTAR.TR2UK(StokGC_Baslik.a_irsaliyetar) & "', "
                SQL_str = SQL_str & " a_vadetarihi  = N'" & TTAR.TR2UK(StokGC_Baslik.a_vadetarihi) & "', "
                SQL_str = SQL_str & " a_cari_id     = " & StokGC_Baslik.a_cari_id & ", "
                SQL_str = SQL_str & " a_ambar_id    = " & StokGC_Baslik.a_ambar_id & ", "
                ' a_oplan_id is written only here, because StokGC_Ekle does not insert it. A
                ' reverse depot set on a new document is stored only after an update.
                SQL_str = SQL_str & " a_oplan_id    = " & StokGC_Baslik.a_oplan_id & ", " '-- Ters Depo
                SQL_str = SQL_str & " a_giskonto    = " & StokGC_Baslik.a_giskonto & ", "
                SQL_str = SQL_str & " a_isktop      = " & StokGC_Baslik.a_isktop & ", "
                SQL_str = SQL_str & " a_kdvtop      = " & StokGC_Baslik.a_kdvtop & ", "
                SQL_str = SQL_str & " a_otvtop      = " & StokGC_Baslik.a_otvtop & ", "
                SQL_str = SQL_str & " a_tuttop      = " & StokGC_Baslik.a_tuttop & ", "
                ' Only the modifier stamps change. The creator fields are left as stored.
                SQL_str = SQL_str & " a_muser       = " & Val(KUL.KOD) & ", "
                SQL_str = SQL_str & " a_mdate       = N'" & TTAR.TR2UK(Now.ToShortDateString) & "', "
                ' Here a_mtime holds date and time together, while StokGC_Ekle writes only the
                ' time.
                SQL_str = SQL_str & " a_mtime       = N'" & TTAR.TR2UK(Now.ToShortDateString) & " " & Now.ToShortTimeString & "', "
                SQL_str = SQL_str & " a_bloke       = " & StokGC_Baslik.a_bloke & ", "
                ' a_kesin is written from the header, and because it passed the check above it is
                ' 0 here.
                SQL_str = SQL_str & " a_kesin       = " & StokGC_Baslik.a_kesin & ", "

                SQL_str = SQL_str & " a_ciktur      = N'" & SQL_Metin(StokGC_Baslik.a_ciktur) & "', "

                SQL_str = SQL_str & " a_fcari       = N'" & SQL_Metin(StokGC_Baslik.a_fcari) & "', "
                SQL_str = SQL_str & " a_fadres1     = N'" & SQL_Metin(StokGC_Baslik.a_fadres1) & "', "
                SQL_str = SQL_str & " a_fadres2     = N'" & SQL_Metin(StokGC_Baslik.a_fadres2) & "', "
                SQL_str = SQL_str & " a_fvno        = N'" & SQL_Metin(StokGC_Baslik.a_fvno) & "', "
                SQL_str = SQL_str & " a_fvda        = N'" & SQL_Metin(StokGC_Baslik.a_fvda) & "', "
                SQL_str = SQL_str & " a_ka          = N'" & SQL_Metin(StokGC_Baslik.a_ka) & "', "
                SQL_str = SQL_str & " a_personel    = " & StokGC_Baslik.a_personel & ", "

                SQL_str = SQL_str & " a_fattur      = " & StokGC_Baslik.a_fattur & ", "
                SQL_str = SQL_str & " a_katur       = " & StokGC_Baslik.a_katur & ", "
                SQL_str = SQL_str & " a_kayer       = " & StokGC_Baslik.a_kayer & ", "
                SQL_str = SQL_str & " a_taksay      = " & StokGC_Baslik.a_taksay & ", "
                SQL_str = SQL_str & " a_komtut      = " & StokGC_Baslik.a_komtut & ", "
                SQL_str = SQL_str & " a_dkatur      = " & StokGC_Baslik.a_dkatur & ", "
                SQL_str = SQL_str & " a_dkayer      = " & StokGC_Baslik.a_dkayer & ", "
                SQL_str = SQL_str & " a_dtaksay     = " & StokGC_Baslik.a_dtaksay & ", "
                SQL_str = SQL_str & " a_harpuan     = " & StokGC_Baslik.a_harpuan & ", "

                SQL_str = SQL_str & " a_kdvtevora   = " & StokGC_Baslik.a_kdvtevora & ", "
                SQL_str = SQL_str & " a_kdvtevtut   = " & StokGC_Baslik.a_kdvtevtut & ", "
                SQL_str = SQL_str & " a_indirtop    = " & StokGC_Baslik.a_indirtop & ", "
                SQL_str = SQL_str & " a_masraftop   = " & StokGC_Baslik.a_masraftop & ", "
                SQL_str = SQL_str & " a_kdvyuv      = " & StokGC_Baslik.a_kdvyuv & ", "
                SQL_str = SQL_str & " a_yer         = N'" & SQL_Metin(StokGC_Baslik.a_yer) & "', "
                SQL_str = SQL_str & " a_yerid       = " & StokGC_Baslik.a_yerid & ", "
                SQL_str = SQL_str & " a_yertur      = " & StokGC_Baslik.a_yertur & ", "
                SQL_str = SQL_str & " a_oivt        = " & StokGC_Baslik.a_oivt & ", "

                SQL_str = SQL_str & " a_adresid     = " & StokGC_Baslik.a_adresid & ", "
                SQL_str = SQL_str & " a_sipno       = N'" & SQL_Metin(StokGC_Baslik.a_sipno) & "', "

                SQL_str = SQL_str & " a_did         = " & StokGC_Baslik.a_did & ", "
                SQL_str = SQL_str & " a_dtut        = " & StokGC_Baslik.a_dtut & ", "
                SQL_str = SQL_str & " a_dkur        = " & StokGC_Baslik.a_dkur & ", "

                SQL_str = SQL_str & " a_kalisktop   = " & StokGC_Baslik.a_kalisktop & ", "
                ' Here a zero branch is written as 0, while the insert in StokGC_Ekle writes NULL
                ' for it.
                SQL_str = SQL_str & " a_sube_id     = " & StokGC_Baslik.a_sube_id & ", "
                SQL_str = SQL_str & " a_var_id      = " & StokGC_Baslik.a_var_id & ", "
                SQL_str = SQL_str & " a_fl_id       = " & StokGC_Baslik.a_fl_id & " "

                SQL_str = SQL_str & " WHERE (a_tur = " & StokGC_Baslik.a_tur & ") AND (a_id = " & StokGC_Baslik.a_id & ")"

                ' Lines are written only when the header update succeeds. A failed update still
                ' falls through to the stock posting at the end and returns True.
                If SQL_KOS(SQL_str, False) = True Then
                    For deger = 0 To StokGC_Satirlari.Count - 1
                        SIRKAN.BUL(StokGC_Satirlari(deger).a_stok_id)
                        ' Same filter as on insert: lines with no stock card or a zero a_mik are
                        ' neither updated nor added.
                        If (CDbl(SIRKAN.SKART.S00_id) <> 0) And (Not StokGC_Satirlari(deger).a_mik = 0) Then

                            ' x_statu 1 means the row already exists and is matched by a_tur, a_id
                            ' and a_sira.
                            If StokGC_Satirlari(deger).x_statu = 1 Then

                                SQL_str = ""
                                SQL_str = "UPDATE " & KUL.tper & "stkhdet"
                                SQL_str = SQL_str & " SET   "
                                ' A zero order number leaves the stored a_sirano unchanged.
                                If Not StokGC_Satirlari(deger).a_sirano = 0 Then
                                    SQL_str = SQL_str & " a_sirano =" & StokGC_Satirlari(deger).a_sirano & " ,"
                                End If

                                ' The line date and account come from the line. StokGC_Hesapla has
                                ' already copied the header account into each line.
                                SQL_str = SQL_str & " a_tarih     = N'" & TTAR.TR2UK(StokGC_Satirlari(deger).a_tarih) & "', "

                                SQL_str = SQL_str & " a_cari_id   = " & StokGC_Satirlari(deger).a_cari_id & ", "
                                ' The stock id can change on update. The reversal above used the
                                ' old stock and the posting at the end uses the new one, since
                                ' both read the stored rows.
                                SQL_str = SQL_str & " a_stok_id   = " & StokGC_Satirlari(deger).a_stok_id & ", "
                                SQL_str = SQL_str & " a_ambar_id  = " & StokGC_Satirlari(deger).a_ambar_id & ", "

                                SQL_str = SQL_str & " a_mik       = " & StokGC_Satirlari(deger).a_mik & ", "
                                SQL_str = SQL_str & " a_brmfiy    = " & StokGC_Satirlari(deger).a_brmfiy & ", "
                                SQL_str = SQL_str & " a_kdv       = " & StokGC_Satirlari(deger).a_kdv & ", "
                                SQL_str = SQL_str & " a_kdvtut    = " & StokGC_Satirlari(deger).a_kdvtut & ", "
                                SQL_str = SQL_str & " a_isk       = " & StokGC_Satirlari(deger).a_isk & ", "
                                SQL_str = SQL_str & " a_isk1      = " & StokGC_Satirlari(deger).a_isk1 & ", "
                                SQL_str = SQL_str & " a_isk2      = " & StokGC_Satirlari(deger).a_isk2 & ", "
                                SQL_str = SQL_str & " a_isktut    = " & StokGC_Satirlari(deger).a_isktut & ", "
                                SQL_str = SQL_str & " a_otv       = " & StokGC_Satirlari(deger).a_otv & ", "
                                SQL_str = SQL_str & " a_otvtut    = " & StokGC_Satirlari(deger).a_otvtut & ", "
                                SQL_str = SQL_str & " a_tutar     = " & StokGC_Satirlari(deger).a_tutar & ", "

                                SQL_str = SQL_str & " a_ack       = N'" & SQL_Metin(StokGC_Satirlari(deger).a_ack) & "', "
                                SQL_str = SQL_str & " a_durum     = N'" & SQL_Metin(StokGC_Satirlari(deger).a_durum) & "', "
                                SQL_str = SQL_str & " a_perid     = " & StokGC_Satirlari(deger).a_perid & ", "
                                SQL_str = SQL_str & " a_atar      = N'" & TTAR.TR2UK(StokGC_Satirlari(deger).a_atar) & "', "

                                SQL_str = SQL_str & " a_bloke     = " & StokGC_Satirlari(deger).a_bloke & ", "
                                ' The line's a_kesin is written back as the object holds it.
                                SQL_str = SQL_str & " a_kesin     = " & StokGC_Satirlari(deger).a_kesin & ", "
                                SQL_str = SQL_str & " a_did       = " & StokGC_Satirlari(deger).a_did & ", "

                                SQL_str = SQL_str & " a_dtut      = " & StokGC_Satirlari(deger).a_dtut & ", "
                                SQL_str = SQL_str & " a_dkur      = " & StokGC_Satirlari(deger).a_dkur & ", "

                                SQL_str = SQL_str & " a_indirim   = " & StokGC_Satirlari(deger).a_indirim & ", "
                                SQL_str = SQL_str & " a_masraf    = " & StokGC_Satirlari(deger).a_masraf & ", "
                                SQL_str = SQL_str & " a_isk3      = " & StokGC_Satirlari(deger).a_isk3 & ", "
                                SQL_str = SQL_str & " a_isk4      = " & StokGC_Satirlari(deger).a_isk4 & ", "
                                SQL_str = SQL_str & " a_isk5      = " & StokGC_Satirlari(deger).a_isk5 & ", "
                                SQL_str = SQL_str & " a_masmer    = " & StokGC_Satirlari(deger).a_masmer & ", "
                                SQL_str = SQL_str & " a_masyer    = " & StokGC_Satirlari(deger).a_masyer & ", "

                                SQL_str = SQL_str & " a_fatfiyat  = " & StokGC_Satirlari(deger).a_fatfiyat & ", "
                                SQL_str = SQL_str & " a_fateh     = N'" & SQL_Metin(StokGC_Satirlari(deger).a_fateh) & "', "
                                SQL_str = SQL_str & " a_fattur    = " & StokGC_Satirlari(deger).a_fattur & ", "
                                SQL_str = SQL_str & " a_fatid     = " & StokGC_Satirlari(deger).a_fatid & ", "

                                SQL_str = SQL_str & " a_sbrm      = N'" & SQL_Metin(StokGC_Satirlari(deger).a_sbrm) & "', "
                                SQL_str = SQL_str & " a_sbrmcrp   = " & StokGC_Satirlari(deger).a_sbrmcrp & ", "
                                SQL_str = SQL_str & " a_sbrmmik   = " & StokGC_Satirlari(deger).a_sbrmmik & ", "
                                SQL_str = SQL_str & " a_sbrmfiy   = " & StokGC_Satirlari(deger).a_sbrmfiy & ", "

                                SQL_str = SQL_str & " a_oivy      = " & StokGC_Satirlari(deger).a_oivy & ", "
                                SQL_str = SQL_str & " a_oivt      = " & StokGC_Satirlari(deger).a_oivt & ", "
                                SQL_str = SQL_str & " a_gsisko    = " & StokGC_Satirlari(deger).a_gsisko & ", "
                                SQL_str = SQL_str & " a_gsiskt    = " & StokGC_Satirlari(deger).a_gsiskt & ", "

                                ' The branch is taken from the line here, whereas StokGC_Ekle uses
                                ' the header's. A value of 0 is stored as NULL.
                                If StokGC_Satirlari(deger).a_sube_id = 0 Then
                                    SQL_str = SQL_str & " a_sube_id =  Null , "
                                Else
                                    SQL_str = SQL_str & " a_sube_id =  " & StokGC_Satirlari(deger).a_sube_id & " , "
                                End If
                                If StokGC_Satirlari(deger).a_refsira = 0 Then
                                    SQL_str = SQL_str & " a_refsira =  Null , "
                                Else
                                    SQL_str = SQL_str & " a_refsira =  " & StokGC_Satirlari(deger).a_refsira & " , "
                                End If

                                ' The barcode and assortment values go through the property
                                ' getters, which return the same fields as a_barkod, a_asorti_mik
                                ' and a_asorti_id.
                                SQL_str = SQL_str & " a_barkod      = N'" & SQL_Metin(StokGC_Satirlari(deger).Satir_Barkod_Bilgisi) & "', "
                                SQL_str = SQL_str & " a_asorti_mik  = " & StokGC_Satirlari(deger).Satir_Asorti_Miktari & ", "
                                SQL_str = SQL_str & " a_asorti_id   = " & StokGC_Satirlari(deger).Satir_Asorti_Id & " "

                                SQL_str = SQL_str & " WHERE  "
                                ' The row key is the line's own a_tur, a_id and a_sira, as loaded
                                ' by StokGC_Bul or assigned when the line was inserted here.
                                SQL_str = SQL_str & " (a_tur = " & StokGC_Satirlari(deger).a_tur & ") "
                                SQL_str = SQL_str & " AND (a_id = " & StokGC_Satirlari(deger).a_id & ") "
                                SQL_str = SQL_str & " AND (a_sira = " & StokGC_Satirlari(deger).a_sira & ")"
                                If SQL_KOS(SQL_str) = True Then

                                End If
                            Else
                                ' The line is marked as saved before the insert, so a later call
                                ' updates it instead of inserting it again.
                                StokGC_Satirlari(deger).x_statu = 1

                                SQL_str = ""
                                ' The highest stored a_sira is read again for each new line after
                                ' the previous insert, so two new lines in one call get
                                ' consecutive numbers, for example 6 and 7.
                                SQL_str = "SELECT MAX(a_sira) AS EB"
                                SQL_str = SQL_str & " FROM " & KUL.tper & "stkhdet"
                                SQL_str = SQL_str & " WHERE (a_tur = " & StokGC_Baslik.a_tur & ") AND (a_id = " & StokGC_Baslik.a_id & ")"
                                SQL_tbl = SQL_TABLO(SQL_str, "T", False, False, False)
                                ' The new line goes one past the highest a_sira found, for example
                                ' 6 when the document ends at 5.
                                Sira = NULN(SQL_tbl, 0, "EB") + 1
                                StokGC_Satirlari(deger).a_sira = Sira
                                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                SQL_str = ""
                                SQL_str = "INSERT INTO " & KUL.tper & "stkhdet"
                                SQL_str = SQL_str & " (a_tur, a_id, a_gc, a_sira, a_sirano, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isk1, a_isk2, a_isk3, a_isk4, a_isk5, a_isktut, a_tutar, a_ack, a_otv, a_otvtut, a_perid, a_bloke, a_kesin, a_fattur, a_fatid, a_sbrm, a_sbrmcrp, a_sbrmmik, a_sbrmfiy,  "
                                SQL_str = SQL_str & "  a_oivy, a_oivt, a_indirim, a_gsisko, a_gsiskt, a_did, a_dtut, a_dkur, a_fatfiyat, a_sube_id, a_refsira, a_barkod, a_asorti_mik, a_asorti_id )"
                                SQL_str = SQL_str & " Select "
                                ' a_tur and a_id come from the line. A line added through
                                ' StokGC_Satir_Ekle to a loaded document carries the header's
                                ' values.
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_tur & " as a_tur,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_id & " as a_id,"
                                ' a_gc is chosen from the header type here, because StokGC_Bul
                                ' does not load the header's a_gc.
                                If StokGC_Baslik.a_tur = 1 Then
                                    SQL_str = SQL_str & " 'C' as a_gc,"
                                Else
                                    SQL_str = SQL_str & " 'G' as a_gc,"
                                End If
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_sira & " as a_sira,"

                                If Not StokGC_Satirlari(deger).a_sirano = 0 Then
                                    SQL_str = SQL_str & " a_sirano =" & StokGC_Satirlari(deger).a_sirano & " ,"
                                Else
                                    SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_sira & " as a_sirano,"
                                End If

                                SQL_str = SQL_str & " N'" & TTAR.TR2UK(StokGC_Satirlari(deger).a_tarih) & "' as a_tarih,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_cari_id & " as a_cari_id,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_stok_id & " as a_stok_id,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_ambar_id & " as a_ambar_id,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_mik & " as a_mik,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_brmfiy & " as a_brmfiy,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_kdv & " as a_kdv,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_kdvtut & " as a_kdvtut,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_isk & " as a_isk,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_isk1 & " as a_isk1,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_isk2 & " as a_isk2,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_isk3 & " as a_isk3,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_isk4 & " as a_isk4,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_isk5 & " as a_isk5,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_isktut & " as a_isktut,"

                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_tutar & " as a_tutar,"
                                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Satirlari(deger).a_ack) & "' as a_ack,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_otv & " as a_otv,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_otvtut & " as a_otvtut,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_perid & " as a_perid,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_bloke & " as a_bloke,"
                                SQL_str = SQL_str & " 0 as a_kesin, "
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_fattur & " as a_fattur,"
                                ' a_fatid is written as held, since StokGC_Hesapla has already
                                ' linked any unlinked line to this header.
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_fatid & " as a_fatid,"
                                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Satirlari(deger).a_sbrm) & "' as a_sbrm,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_sbrmcrp & " as a_sbrmcrp,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_sbrmmik & " as a_sbrmmik,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_sbrmfiy & " as a_sbrmfiy,"

                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_oivy & " as a_oivy,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_oivt & " as a_oivt,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_indirim & " as a_indirim,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_gsisko & " as a_gsisko,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_gsiskt & " as a_gsiskt,"

                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_did & " as a_did,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_dtut & " as a_dtut,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_dkur & " as a_dkur,"

                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_fatfiyat & " As a_fatfiyat, "

                                ' As in the update above, the branch comes from the line itself.
                                If StokGC_Satirlari(deger).a_sube_id = 0 Then
                                    SQL_str = SQL_str & "  Null As a_sube_id, "
                                Else
                                    SQL_str = SQL_str & "  " & StokGC_Satirlari(deger).a_sube_id & " as a_sube_id, "
                                End If

                                If StokGC_Satirlari(deger).a_refsira = 0 Then
                                    SQL_str = SQL_str & "  Null As a_refsira , "
                                Else
                                    SQL_str = SQL_str & "  " & StokGC_Satirlari(deger).a_refsira & " as a_refsira , "
                                End If

                                SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Satirlari(deger).a_barkod) & "' as a_barkod,"
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_asorti_mik & " As a_asorti_mik, "
                                SQL_str = SQL_str & " " & StokGC_Satirlari(deger).a_asorti_id & " As a_asorti_id "

                                If SQL_KOS(SQL_str) = True Then
                                End If
                            End If
                        End If
                    Next deger
                End If
        End Select

        ' The document is read back after all writes, so the posting uses the rows as they are now
        ' stored, including new lines and changed quantities.
        Kayitli.StokGC_Bul(StokGC_Baslik.a_tur, StokGC_Baslik.a_id)
        ' Lines skipped by the filter were not stored, so they move no stock.
        Kayitli.Satir_Stoklari_Yansit(-1)
        Return True
    End Function

    ''' <summary>
    ''' Applies or reverses the stock movement of this document's saved rows for one stock id, on
    ''' both the overall and the per-depot quantity. YTur -1 applies the movement ("G+" for entries,
    ''' "C+" for exits), 1 reverses it ("G-", "C-"), and any other value does nothing. Quantities
    ''' come from stkhdet, not from StokGC_Satirlari. Apply the movement after the rows are
    ''' inserted, and reverse it before they are deleted.
    ''' </summary>
    Public Sub stok_yansit(ByVal SID As Long, ByVal YTur As Integer)

        Dim XARID As Double
        Dim LSTR_HDetTbl As String
        Dim SQL_tbl As New DataTable
        Dim FTR As String
        Dim LSTR_HMasTbl As String
        Dim XMIK As Double
        Dim SQL_str2 As String
        Dim XSID As Double
        Dim RKAY As Long = 0

        LSTR_HMasTbl = ""
        LSTR_HDetTbl = ""

        LSTR_HMasTbl = KUL.tper & "stkhmas"
        ' Both table names carry the KUL.tper prefix used by the other document tables here.
        LSTR_HDetTbl = KUL.tper & "stkhdet"

        ' Only types 1 and 6 carry stock movement here, and the direction is taken from the type,
        ' not from a_gc.
        Select Case StokGC_Baslik.a_tur
            ' Type 1 gives 'C' and type 6 gives 'G'. Any other header type leaves without
            ' querying.
            Case 1 : FTR = "C"
            Case 6 : FTR = "G"
            Case Else : Exit Sub
        End Select

        ' Both branches run the same query, and only the direction codes passed to BG differ.
        If YTur = -1 Then
            SQL_str2 = ""
            SQL_str2 = "SELECT a_tur, a_id, a_sira, a_stok_id, a_ambar_id, a_mik"
            SQL_str2 = SQL_str2 & " FROM " & LSTR_HDetTbl

            SQL_str2 = SQL_str2 & " WHERE (a_tur = " & StokGC_Baslik.a_tur & ") AND (a_id = " & StokGC_Baslik.a_id & ")"
            ' Limiting the query to SID leaves rows of other stocks on the same document alone.
            ' This is what lets StokGC_Satir_Sil adjust a single stock.
            SQL_str2 = SQL_str2 & " AND a_stok_id=" & SID
            SQL_tbl = SQL_TABLO(SQL_str2, "T", False, False, False)

            For RKAY = 0 To SQL_tbl.Rows.Count - 1
                ' The ids are read as Double through NULD and converted with CLng when they are
                ' passed to BG.
                XSID = NULD(SQL_tbl, RKAY, "a_stok_id")
                ' Each row's own depot is used, so lines in different depots move their own
                ' depot's quantity.
                XARID = NULD(SQL_tbl, RKAY, "a_ambar_id")
                XMIK = NULD(SQL_tbl, RKAY, "a_mik")
                If FTR = "G" Then
                    ' Example: two rows of this stock, 4 in one depot and 6 in another, add 10 to
                    ' the overall quantity, 4 to the first depot and 6 to the second.
                    BG.stok_miktar(CLng(XSID), XMIK, "G+")
                    BG.depo_stok_miktar(CLng(XARID), CLng(XSID), XMIK, "G+")
                End If
                If FTR = "C" Then
                    BG.stok_miktar(CLng(XSID), XMIK, "C+")
                    BG.depo_stok_miktar(CLng(XARID), CLng(XSID), XMIK, "C+")
                End If
            Next RKAY
        End If

        ' YTur 1 mirrors -1 exactly. Running both with no change to the rows in between leaves the
        ' quantities as they were.
        If YTur = 1 Then
            SQL_str2 = ""
            SQL_str2 = "SELECT a_tur, a_id, a_sira, a_stok_id, a_ambar_id, a_mik"
            SQL_str2 = SQL_str2 & " FROM " & LSTR_HDetTbl

            SQL_str2 = SQL_str2 & " WHERE (a_tur = " & StokGC_Baslik.a_tur & ") AND (a_id = " & StokGC_Baslik.a_id & ")"
            SQL_str2 = SQL_str2 & " AND a_stok_id=" & SID
            SQL_tbl = SQL_TABLO(SQL_str2, "T", False, False, False)

            For RKAY = 0 To SQL_tbl.Rows.Count - 1
                XSID = NULD(SQL_tbl, RKAY, "a_stok_id")
                XARID = NULD(SQL_tbl, RKAY, "a_ambar_id")
                XMIK = NULD(SQL_tbl, RKAY, "a_mik")
                If FTR = "G" Then
                    BG.stok_miktar(CLng(XSID), XMIK, "G-")
                    BG.depo_stok_miktar(CLng(XARID), CLng(XSID), XMIK, "G-")
                End If
                If FTR = "C" Then
                    BG.stok_miktar(CLng(XSID), XMIK, "C-")
                    BG.depo_stok_miktar(CLng(XARID), CLng(XSID), XMIK, "C-")
                End If
            Next RKAY
        End If
    End Sub

    ''' <summary>
    ''' Runs stok_yansit once for each stock of StokGC_Satirlari, since it moves all saved rows of a
    ''' stock at a time.
    ''' </summary>
    Private Sub Satir_Stoklari_Yansit(ByVal YTur As Integer)
        Dim i As Integer
        Dim k As Integer
        Dim Tekrar As Boolean
        ' For each line, the inner loop checks the lines before it, so each stock id is handled
        ' only at its first appearance. Example: stocks 7, 9 and 7 call stok_yansit once for 7 and
        ' once for 9.
        For i = 0 To StokGC_Satirlari.Count - 1
            Tekrar = False
            For k = 0 To i - 1
                If StokGC_Satirlari(k).a_stok_id = StokGC_Satirlari(i).a_stok_id Then Tekrar = True
            Next k
            ' The header of this instance supplies the type and id used by stok_yansit, so this
            ' must run on an object whose header matches the stored rows.
            If Not Tekrar Then stok_yansit(StokGC_Satirlari(i).a_stok_id, YTur)
        Next i
    End Sub

    ''' <summary>
    ''' Creates or removes the production slips for dimensioned products sold on document Ftur/FId.
    ''' Onay 0 removes every slip earlier created for that document and reverses its stock. Onay 1
    ''' creates a pair of slips, type 51 entry and type 52 exit, for each qualifying line. Only
    ''' source types whose maxid row has a_tur "SCFAT" are handled.
    ''' </summary>
    Public Sub Boyut_Yansit(ByVal Onay As Long, ByVal Ftur As Long, ByVal FId As Long)
        Dim dcarp As Long = 0
        Dim ana_tablo, det_tablo As DataTable
        Dim xDON As Double
        Dim SQL_str As String = ""
        ana_tablo = New DataTable
        det_tablo = New DataTable
        Dim DYDV_TMP As Double
        Dim URETIM_FI_ID, KESME_FI_ID As Long
        Dim I As Long = 0
        Dim I1 As Long = 0
        Dim FTR As String
        URETIM_FI_ID = 0 : KESME_FI_ID = 0
        xDON = 0
        DYDV_TMP = 0

        ' The maxid row for the source type decides whether anything runs, and only the a_tur
        ' column of its first row is tested.
        SQL_str = ""
        SQL_str = "SELECT a_id, a_tur, a_kod, a_adi, a_gc, a_max, a_sablon, a_deger"
        SQL_str = SQL_str & " FROM " & KUL.tper & "maxid"
        SQL_str = SQL_str & " WHERE(a_id = " & Ftur & ")"
        ana_tablo = SQL_TABLO(SQL_str, "T", False, False, False)

        ' The test is on the text in the maxid row's a_tur column, not on the number Ftur itself.
        If Not NULA(ana_tablo, 0, "a_tur") = "SCFAT" Then
            Exit Sub
        End If

        '### KESME FIŞI OLUŞTUR ##############################################
        '#####################################################################

        dcarp = Val(Parametre(-1, "079"))

        ' Onay values other than 0 and 1 do nothing.
        Select Case Onay
            Case 0
                SQL_str = ""
                SQL_str = "SELECT a_gc, a_tur, a_id"
                SQL_str = SQL_str & " FROM " & KUL.tper & "stkhmas"
                ' Slips made by this method are found by a_yer 'BOYUT', with a_yertur/a_yerid
                ' pointing at the source document and a type of 51 or 52.
                SQL_str = SQL_str & " WHERE (a_yer = N'BOYUT') AND (a_yertur = " & Ftur & ") AND (a_yerid = " & FId & ") AND (a_tur IN (51, 52))"
                ' Each slip found is handled on its own: its stock first, then its rows, then its
                ' header.
                ana_tablo = SQL_TABLO(SQL_str, "T", False, False, False)

                For I = 0 To ana_tablo.Rows.Count - 1
                    SQL_str = ""
                    SQL_str = "SELECT   a_tur, a_id, a_stok_id, a_ambar_id, a_mik"
                    SQL_str = SQL_str & " FROM " & KUL.tper & "stkhdet"
                    ' Every row of the slip is read, whatever stock it carries.
                    SQL_str = SQL_str & " WHERE  (a_tur = " & NULN(ana_tablo, I, "a_tur") & ") AND (a_id = " & NULN(ana_tablo, I, "a_id") & ")"
                    det_tablo = SQL_TABLO(SQL_str, "T", False, False, False)

                    For I1 = 0 To det_tablo.Rows.Count - 1
                        ' The direction comes from the slip header. Entry slips are reduced with
                        ' "G-" and exit slips with "C-", undoing the "G+"/"C+" applied when they
                        ' were created.
                        FTR = NULA(ana_tablo, I, "a_gc")
                        If FTR = "G" Then
                            ' Here the ids come through NULN and are passed without conversion.
                            BG.stok_miktar(NULN(det_tablo, I1, "a_stok_id"), NULD(det_tablo, I1, "a_mik"), "G-")
                            BG.depo_stok_miktar(NULN(det_tablo, I1, "a_ambar_id"), NULN(det_tablo, I1, "a_stok_id"), NULD(det_tablo, I1, "a_mik"), "G-")
                        ElseIf FTR = "C" Then
                            BG.stok_miktar(NULN(det_tablo, I1, "a_stok_id"), NULD(det_tablo, I1, "a_mik"), "C-")
                            BG.depo_stok_miktar(NULN(det_tablo, I1, "a_ambar_id"), NULN(det_tablo, I1, "a_stok_id"), NULD(det_tablo, I1, "a_mik"), "C-")
                        End If
                    Next I1

                    ' Stock is reversed before the rows are deleted, because the quantities are
                    ' read from those rows.
                    SQL_str = "DELETE "
                    SQL_str = SQL_str & " FROM " & KUL.tper & "stkhdet"
                    SQL_str = SQL_str & " WHERE  (a_tur = " & NULN(ana_tablo, I, "a_tur") & ") AND (a_id = " & NULN(ana_tablo, I, "a_id") & ")"
                    SQL_KOS(SQL_str)

                    ' The slip header is removed after its rows, matched by the same type and id.
                    SQL_str = "DELETE "
                    SQL_str = SQL_str & " FROM " & KUL.tper & "stkhmas"
                    SQL_str = SQL_str & " WHERE  (a_tur = " & NULN(ana_tablo, I, "a_tur") & ") AND (a_id = " & NULN(ana_tablo, I, "a_id") & ")"
                    SQL_KOS(SQL_str)
                Next I
            Case 1
                ' Parameter 079 switches slip creation off when it is 0. Removal under Onay 0 runs
                ' regardless of it.
                If dcarp = 0 Then Exit Sub


                ' For types 12 and 13 the parent stock enters by volume on slip 51 and the child
                ' stock leaves by its line quantity on slip 52. Every other type swaps the roles.
                If (Ftur = 12) Or (Ftur = 13) Then
                    ' The source lines are read from stkcdet, matched on a_fattur and a_fatid, and
                    ' not from stkhdet.
                    SQL_str = "SELECT "
                    SQL_str = SQL_str & " DET.a_stok_id, "
                    SQL_str = SQL_str & " DET.a_ambar_id, "
                    SQL_str = SQL_str & " DET.a_mik, "
                    SQL_str = SQL_str & " DET.a_brmfiy, "
                    SQL_str = SQL_str & " STOK_YAVRU.a_kod, "
                    SQL_str = SQL_str & " STOK_YAVRU.a_adi, "
                    SQL_str = SQL_str & " STOK_YAVRU.a_birim, "
                    SQL_str = SQL_str & " STOK_YAVRU.a_reftip, "
                    SQL_str = SQL_str & " STOK_YAVRU.a_refstokid, "
                    SQL_str = SQL_str & " STOK_YAVRU.a_xen, "
                    SQL_str = SQL_str & " STOK_YAVRU.a_xboy, "
                    SQL_str = SQL_str & " STOK_YAVRU.a_xyuk, "
                    SQL_str = SQL_str & " STOK_ANA.a_id AS ANA_SID, "
                    SQL_str = SQL_str & " STOK_ANA.a_kod AS ANA_SKOD, "
                    SQL_str = SQL_str & " STOK_ANA.a_adi AS ANA_SAD, "
                    SQL_str = SQL_str & " STOK_ANA.a_birim AS ANA_SBRM, "
                    SQL_str = SQL_str & " STOK_ANA.a_afiyat AS ANA_SAFIY, "
                    SQL_str = SQL_str & " STOK_ANA.a_sfiyat AS ANA_SSFIY "
                    SQL_str = SQL_str & " FROM "
                    SQL_str = SQL_str & " " & KUL.tper & "stkcdet AS DET INNER JOIN"
                    ' STOK_YAVRU is the line's own card and STOK_ANA the card it references
                    ' through a_refstokid. Both come from the stok table with the KUL.tfrm prefix.
                    SQL_str = SQL_str & " " & KUL.tfrm & "stok AS STOK_YAVRU ON DET.a_stok_id = STOK_YAVRU.a_id INNER JOIN"
                    SQL_str = SQL_str & " " & KUL.tfrm & "stok AS STOK_ANA ON STOK_YAVRU.a_refstokid = STOK_ANA.a_id"
                    SQL_str = SQL_str & " WHERE  (DET.a_fattur = " & Ftur & ") AND (DET.a_fatid = " & FId & ") AND (STOK_YAVRU.a_reftip = N'S')"
                    ' Only lines whose stock card has a_reftip 'S' and a parent card through
                    ' a_refstokid are picked up. The inner joins drop lines with no matching
                    ' parent card.
                    ana_tablo = SQL_TABLO(SQL_str, "T", False, False, False)

                    ' Each qualifying line gets its own pair of slips, each slip holding a single
                    ' row at a_sira 1. Nothing here removes slips from an earlier run, so call
                    ' with Onay 0 first when recreating them.
                    For I = 0 To ana_tablo.Rows.Count - 1

                        ' Each slip header takes a new id from TSAY.MAX_FIS_SC for its own type,
                        ' 51 here.
                        KESME_FI_ID = TSAY.MAX_FIS_SC(51, 1)
                        SQL_str = ""
                        SQL_str = "INSERT INTO " & KUL.tper & "stkhmas"
                        SQL_str = SQL_str & " (a_yer, a_yertur, a_yerid, a_gc, a_tur, a_id, a_kod, a_bno, a_ack, a_tarih, a_cari_id, a_ambar_id, a_isktop, a_kdvtop, a_tuttop, a_sube_id, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_kesin) "

                        SQL_str = SQL_str & " Select "
                        ' a_yer 'BOYUT', together with a_yertur and a_yerid, is the tag that the
                        ' Onay 0 branch searches for when it removes these slips.
                        SQL_str = SQL_str & " 'BOYUT' as a_yer,"
                        SQL_str = SQL_str & " " & Ftur & " as a_yertur,"
                        SQL_str = SQL_str & " " & FId & " as a_yerid,"
                        SQL_str = SQL_str & " 'G' as a_gc,"

                        SQL_str = SQL_str & " 51 as a_tur,"
                        SQL_str = SQL_str & " " & KESME_FI_ID & " as a_id,"
                        ' The code and document number are 'BOY-' followed by the new id, for
                        ' example BOY-31.
                        SQL_str = SQL_str & " N'BOY-" & KESME_FI_ID & "' as a_kod,"
                        SQL_str = SQL_str & " N'BOY-" & KESME_FI_ID & "' as a_bno,"
                        SQL_str = SQL_str & " N'Boyutlu Satış Üretimden Giriş' as a_ack,"
                        ' The slip date comes from this object's header, not from the source line.
                        SQL_str = SQL_str & " N'" & TTAR.TR2UK(StokGC_Baslik.a_tarih) & "' as a_tarih,"
                        SQL_str = SQL_str & " ''" & " as a_cari_id,"
                        ' Each slip uses the depot of the source line, so every movement stays in
                        ' that depot.
                        SQL_str = SQL_str & " " & NULN(ana_tablo, I, "a_ambar_id") & " as a_ambar_id,"

                        ' Slip headers carry zero totals, and only the rows hold amounts.
                        SQL_str = SQL_str & " 0 as a_isktop,"
                        SQL_str = SQL_str & " 0 as a_kdvtop,"
                        SQL_str = SQL_str & " 0 as a_tuttop,"
                        If StokGC_Baslik.a_sube_id = 0 Then
                            SQL_str = SQL_str & "  Null As a_sube_id, "
                        Else
                            SQL_str = SQL_str & "  " & StokGC_Baslik.a_sube_id & " as a_sube_id, "
                        End If
                        SQL_str = SQL_str & " " & KUL.KOD & " as a_cuser,"
                        SQL_str = SQL_str & " N'" & TTAR.TR2UK(Now.ToShortDateString) & "' as a_cdate,"
                        SQL_str = SQL_str & " N'" & Now.ToShortTimeString & "' as a_ctime,"
                        SQL_str = SQL_str & " " & KUL.KOD & " as a_muser,"
                        SQL_str = SQL_str & " N'" & TTAR.TR2UK(Now.ToShortDateString) & "' as a_mdate,"
                        SQL_str = SQL_str & " N'" & Now.ToShortTimeString & "' as a_mtime,"
                        SQL_str = SQL_str & " 0 as a_bloke,"
                        SQL_str = SQL_str & " 0 as a_kesin"
                        SQL_KOS(SQL_str)

                        ' This is the volume in the parent's unit: a_xen × a_xboy × a_xyuk /
                        ' 1,000,000 per piece, times the line quantity. Example: 200 × 100 × 50
                        ' gives 1 per piece, so 3 pieces give 3.
                        xDON = NULD(ana_tablo, I, "a_xen") * NULD(ana_tablo, I, "a_xboy") * NULD(ana_tablo, I, "a_xyuk") / 1000000
                        xDON = xDON * NULD(ana_tablo, I, "a_mik")

                        SQL_str = ""
                        SQL_str = "INSERT INTO " & KUL.tper & "stkhdet"
                        SQL_str = SQL_str & " (a_gc, a_tur, a_id, a_fattur, a_fatid, a_sira, a_sbrmmik, a_sbrm, a_sbrmcrp, a_sbrmfiy, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isktut, a_tutar, a_ack, a_bloke, a_sube_id, a_kesin) "
                        SQL_str = SQL_str & " Select "
                        SQL_str = SQL_str & " 'G' as a_gc,"
                        SQL_str = SQL_str & " " & 51 & " as a_tur,"
                        SQL_str = SQL_str & " " & KESME_FI_ID & " as a_id,"
                        SQL_str = SQL_str & " " & 51 & " as a_fattur,"
                        SQL_str = SQL_str & " " & KESME_FI_ID & " as a_fatid,"
                        SQL_str = SQL_str & " " & 1 & " as a_sira,"
                        ' The row has multiplier 1, so a_sbrmmik and a_mik both equal the volume.
                        SQL_str = SQL_str & " " & xDON & " as a_sbrmmik, "
                        ' The entry row uses the parent card's unit.
                        SQL_str = SQL_str & " '" & SQL_Metin(NULA(ana_tablo, I, "ANA_SBRM")) & "' as a_sbrm, "
                        SQL_str = SQL_str & " " & 1 & " as a_sbrmcrp, "
                        ' The unit price is the parent's a_afiyat, written to both a_sbrmfiy and
                        ' a_brmfiy.
                        SQL_str = SQL_str & " " & NULD(ana_tablo, I, "ANA_SAFIY") & " as a_sbrmfiy, "
                        SQL_str = SQL_str & " N'" & TTAR.TR2UK(StokGC_Baslik.a_tarih) & "' as a_tarih,"
                        SQL_str = SQL_str & " 0 as a_cari_id,"
                        SQL_str = SQL_str & " " & NULN(ana_tablo, I, "ANA_SID") & " as a_stok_id,"
                        SQL_str = SQL_str & " " & NULN(ana_tablo, I, "a_ambar_id") & " as a_ambar_id,"
                        SQL_str = SQL_str & " " & xDON & " as a_mik,"
                        SQL_str = SQL_str & " " & NULD(ana_tablo, I, "ANA_SAFIY") & " as a_brmfiy,"
                        ' Slip rows carry no KDV and no discount.
                        SQL_str = SQL_str & " 0 as a_kdv,"
                        SQL_str = SQL_str & " 0 as a_kdvtut,"
                        SQL_str = SQL_str & " 0 as a_isk,"
                        SQL_str = SQL_str & " 0 as a_isktut,"
                        ' The parent row is valued at the parent's a_afiyat times the volume. With
                        ' an a_afiyat of 40 and a volume of 3, that is 120.
                        SQL_str = SQL_str & " " & NULD(ana_tablo, I, "ANA_SAFIY") * xDON & "  as a_tutar,"
                        SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_ack) & "' as a_ack,"
                        SQL_str = SQL_str & " 0 as a_bloke,"
                        If StokGC_Baslik.a_sube_id = 0 Then
                            SQL_str = SQL_str & "  Null As a_sube_id, "
                        Else
                            SQL_str = SQL_str & "  " & StokGC_Baslik.a_sube_id & " as a_sube_id, "
                        End If
                        SQL_str = SQL_str & " 0 as a_kesin"

                        ' Stock moves straight through BG right after each row insert that
                        ' succeeds, not through stok_yansit.
                        If SQL_KOS(SQL_str) = True Then
                            ' Stock moves only when the row insert succeeds, so the stored rows
                            ' and the quantity change stay in step for a later reversal under Onay
                            ' 0.
                            BG.stok_miktar(NULN(ana_tablo, I, "ANA_SID"), xDON, "G+")
                            BG.depo_stok_miktar(NULN(ana_tablo, I, "a_ambar_id"), NULN(ana_tablo, I, "ANA_SID"), xDON, "G+")
                        End If


                        ' DYDV_TMP is volume × quantity × a_afiyat, the same value as the parent
                        ' row's a_tutar, so both slips of a pair carry equal totals.
                        DYDV_TMP = NULD(ana_tablo, I, "a_xen") * NULD(ana_tablo, I, "a_xboy") * NULD(ana_tablo, I, "a_xyuk") / 1000000
                        DYDV_TMP = DYDV_TMP * NULD(ana_tablo, I, "a_mik")
                        DYDV_TMP = DYDV_TMP * NULD(ana_tablo, I, "ANA_SAFIY")

                        ' The exit slip draws its id from MAX_FIS_SC with type 52.
                        URETIM_FI_ID = TSAY.MAX_FIS_SC(52, 1)
                        SQL_str = ""
                        SQL_str = "INSERT INTO " & KUL.tper & "stkhmas"
                        SQL_str = SQL_str & " (a_yer, a_yertur, a_yerid, a_gc, a_tur, a_id, a_kod, a_bno, a_ack, a_tarih, a_cari_id, a_ambar_id, a_isktop, a_kdvtop, a_tuttop, a_sube_id, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_kesin) "

                        SQL_str = SQL_str & " Select "
                        SQL_str = SQL_str & " 'BOYUT' as a_yer,"
                        SQL_str = SQL_str & " " & Ftur & " as a_yertur,"
                        SQL_str = SQL_str & " " & FId & " as a_yerid,"
                        SQL_str = SQL_str & " 'C' as a_gc,"

                        SQL_str = SQL_str & " 52 as a_tur,"
                        SQL_str = SQL_str & " " & URETIM_FI_ID & " as a_id,"
                        SQL_str = SQL_str & " N'BOY-" & URETIM_FI_ID & "' as a_kod,"
                        SQL_str = SQL_str & " N'BOY-" & URETIM_FI_ID & "' as a_bno,"
                        SQL_str = SQL_str & " N'Boyutlu Satış Üretime Çıkış' as a_ack,"
                        SQL_str = SQL_str & " N'" & TTAR.TR2UK(StokGC_Baslik.a_tarih) & "' as a_tarih,"
                        SQL_str = SQL_str & " ''" & " as a_cari_id,"
                        SQL_str = SQL_str & " " & NULN(ana_tablo, I, "a_ambar_id") & " as a_ambar_id,"

                        SQL_str = SQL_str & " 0 as a_isktop,"
                        SQL_str = SQL_str & " 0 as a_kdvtop,"
                        SQL_str = SQL_str & " 0 as a_tuttop,"
                        If StokGC_Baslik.a_sube_id = 0 Then
                            SQL_str = SQL_str & "  Null As a_sube_id, "
                        Else
                            SQL_str = SQL_str & "  " & StokGC_Baslik.a_sube_id & " as a_sube_id, "
                        End If
                        SQL_str = SQL_str & " " & KUL.KOD & " as a_cuser,"
                        SQL_str = SQL_str & " N'" & TTAR.TR2UK(Now.ToShortDateString) & "' as a_cdate,"
                        SQL_str = SQL_str & " N'" & Now.ToShortTimeString & "' as a_ctime,"
                        SQL_str = SQL_str & " " & KUL.KOD & " as a_muser,"
                        SQL_str = SQL_str & " N'" & TTAR.TR2UK(Now.ToShortDateString) & "' as a_mdate,"
                        SQL_str = SQL_str & " N'" & Now.ToShortTimeString & "' as a_mtime,"
                        SQL_str = SQL_str & " 0 as a_bloke,"
                        SQL_str = SQL_str & " 0 as a_kesin;"
                        SQL_KOS(SQL_str)

                        ' The child leaves by the source line's own quantity, in its own unit.
                        xDON = NULD(ana_tablo, I, "a_mik")
                        SQL_str = ""
                        SQL_str = "INSERT INTO " & KUL.tper & "stkhdet"
                        SQL_str = SQL_str & " (a_gc, a_tur, a_id, a_fattur, a_fatid, a_sira, a_sbrmmik, a_sbrm, a_sbrmcrp, a_sbrmfiy, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isktut, a_tutar, a_ack, a_bloke, a_sube_id, a_kesin) "
                        SQL_str = SQL_str & " Select "
                        SQL_str = SQL_str & " 'C' as a_gc,"
                        SQL_str = SQL_str & " " & 52 & " as a_tur,"
                        SQL_str = SQL_str & " " & URETIM_FI_ID & " as a_id,"
                        SQL_str = SQL_str & " " & 52 & " as a_fattur,"
                        SQL_str = SQL_str & " " & URETIM_FI_ID & " as a_fatid,"
                        SQL_str = SQL_str & " " & 1 & " as a_sira,"
                        SQL_str = SQL_str & " " & xDON & " as a_sbrmmik, "
                        ' The exit row uses the child card's unit.
                        SQL_str = SQL_str & " '" & SQL_Metin(NULA(ana_tablo, I, "a_birim")) & "' as a_sbrm, "
                        SQL_str = SQL_str & " " & 1 & " as a_sbrmcrp, "
                        ' A parent price of 0 writes 0 as the child row's price. Otherwise the price is
                        ' area × the parent's price, so that a_mik × price gives a_tutar.
                        If NULD(ana_tablo, I, "ANA_SAFIY") = 0 Then
                            SQL_str = SQL_str & " " & 0 & " as a_sbrmfiy, "
                        Else
                            ' Example: 200 × 100 × 50 / 1,000,000 = 1, and with a parent price of
                            ' 40 that gives 40 per piece. Three pieces then total 120, equal to
                            ' DYDV_TMP.
                            SQL_str = SQL_str & " " & NULD(ana_tablo, I, "a_xen") * NULD(ana_tablo, I, "a_xboy") * NULD(ana_tablo, I, "a_xyuk") / 1000000 * NULD(ana_tablo, I, "ANA_SAFIY") & " as a_sbrmfiy, "
                        End If
                        SQL_str = SQL_str & " N'" & TTAR.TR2UK(StokGC_Baslik.a_tarih) & "' as a_tarih,"
                        SQL_str = SQL_str & " 0 as a_cari_id,"
                        SQL_str = SQL_str & " " & NULN(ana_tablo, I, "a_stok_id") & " as a_stok_id,"
                        SQL_str = SQL_str & " " & NULN(ana_tablo, I, "a_ambar_id") & " as a_ambar_id,"
                        SQL_str = SQL_str & " " & xDON & " as a_mik,"

                        If NULD(ana_tablo, I, "ANA_SAFIY") = 0 Then
                            SQL_str = SQL_str & " " & 0 & " as a_brmfiy,"
                        Else
                            SQL_str = SQL_str & " " & NULD(ana_tablo, I, "a_xen") * NULD(ana_tablo, I, "a_xboy") * NULD(ana_tablo, I, "a_xyuk") / 1000000 * NULD(ana_tablo, I, "ANA_SAFIY") & " as a_brmfiy,"
                        End If

                        SQL_str = SQL_str & " 0 as a_kdv,"
                        SQL_str = SQL_str & " 0 as a_kdvtut,"
                        SQL_str = SQL_str & " 0 as a_isk,"
                        SQL_str = SQL_str & " 0 as a_isktut,"
                        SQL_str = SQL_str & " " & DYDV_TMP & "  as a_tutar,"
                        SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_ack) & "' as a_ack,"
                        SQL_str = SQL_str & " 0 as a_bloke,"
                        If StokGC_Baslik.a_sube_id = 0 Then
                            SQL_str = SQL_str & "  Null As a_sube_id, "
                        Else
                            SQL_str = SQL_str & "  " & StokGC_Baslik.a_sube_id & " as a_sube_id, "
                        End If
                        SQL_str = SQL_str & " 0 as a_kesin"
                        If SQL_KOS(SQL_str) = True Then
                            ' The child's quantity leaves the source line's depot.
                            BG.stok_miktar(NULN(ana_tablo, I, "a_stok_id"), xDON, "C+")
                            BG.depo_stok_miktar(NULN(ana_tablo, I, "a_ambar_id"), NULN(ana_tablo, I, "a_stok_id"), xDON, "C+")
                        End If
                    Next I
                Else

                    ' This is the same source query as above, and only the contents of the slips
                    ' differ.
                    SQL_str = "SELECT "
                    SQL_str = SQL_str & " DET.a_stok_id, "
                    SQL_str = SQL_str & " DET.a_ambar_id, "
                    SQL_str = SQL_str & " DET.a_mik, "
                    SQL_str = SQL_str & " DET.a_brmfiy, "
                    SQL_str = SQL_str & " STOK_YAVRU.a_kod, "
                    SQL_str = SQL_str & " STOK_YAVRU.a_adi, "
                    SQL_str = SQL_str & " STOK_YAVRU.a_birim, "
                    SQL_str = SQL_str & " STOK_YAVRU.a_reftip, "
                    SQL_str = SQL_str & " STOK_YAVRU.a_refstokid, "
                    SQL_str = SQL_str & " STOK_YAVRU.a_xen, "
                    SQL_str = SQL_str & " STOK_YAVRU.a_xboy, "
                    SQL_str = SQL_str & " STOK_YAVRU.a_xyuk, "
                    SQL_str = SQL_str & " STOK_ANA.a_id AS ANA_SID, "
                    SQL_str = SQL_str & " STOK_ANA.a_kod AS ANA_SKOD, "
                    SQL_str = SQL_str & " STOK_ANA.a_adi AS ANA_SAD, "
                    SQL_str = SQL_str & " STOK_ANA.a_birim AS ANA_SBRM, "
                    SQL_str = SQL_str & " STOK_ANA.a_afiyat AS ANA_SAFIY, "
                    SQL_str = SQL_str & " STOK_ANA.a_sfiyat AS ANA_SSFIY "
                    SQL_str = SQL_str & " FROM "
                    SQL_str = SQL_str & " " & KUL.tper & "stkcdet AS DET INNER JOIN"
                    SQL_str = SQL_str & " " & KUL.tfrm & "stok AS STOK_YAVRU ON DET.a_stok_id = STOK_YAVRU.a_id INNER JOIN"
                    SQL_str = SQL_str & " " & KUL.tfrm & "stok AS STOK_ANA ON STOK_YAVRU.a_refstokid = STOK_ANA.a_id"
                    SQL_str = SQL_str & " WHERE  (DET.a_fattur = " & Ftur & ") AND (DET.a_fatid = " & FId & ") AND (STOK_YAVRU.a_reftip = N'S')"
                    ana_tablo = SQL_TABLO(SQL_str, "T", False, False, False)

                    ' Same pair with the roles swapped: the child line's own quantity enters on
                    ' slip 51, and the parent leaves by volume on slip 52.
                    For I = 0 To ana_tablo.Rows.Count - 1
                        '##################################################################

                        DYDV_TMP = NULD(ana_tablo, I, "a_xen") * NULD(ana_tablo, I, "a_xboy") * NULD(ana_tablo, I, "a_xyuk") / 1000000
                        DYDV_TMP = DYDV_TMP * NULD(ana_tablo, I, "a_mik")
                        DYDV_TMP = DYDV_TMP * NULD(ana_tablo, I, "ANA_SAFIY")

                        KESME_FI_ID = TSAY.MAX_FIS_SC(51, 1)

                        SQL_str = ""
                        SQL_str = "INSERT INTO " & KUL.tper & "stkhmas"
                        SQL_str = SQL_str & " (a_yer, a_yertur, a_yerid, a_gc, a_tur, a_id, a_kod, a_bno, a_ack, a_tarih, a_cari_id, a_ambar_id, a_isktop, a_kdvtop, a_tuttop, a_sube_id, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_kesin) "

                        SQL_str = SQL_str & " Select "
                        SQL_str = SQL_str & " 'BOYUT' as a_yer,"
                        SQL_str = SQL_str & " " & Ftur & " as a_yertur,"
                        SQL_str = SQL_str & " " & FId & " as a_yerid,"
                        SQL_str = SQL_str & " 'G' as a_gc,"

                        SQL_str = SQL_str & " 51 as a_tur,"
                        SQL_str = SQL_str & " " & KESME_FI_ID & " as a_id,"
                        SQL_str = SQL_str & " N'BOY-" & KESME_FI_ID & "' as a_kod,"
                        SQL_str = SQL_str & " N'BOY-" & KESME_FI_ID & "' as a_bno,"
                        SQL_str = SQL_str & " N'Boyutlu Satış Üretimden Giriş' as a_ack,"
                        SQL_str = SQL_str & " N'" & TTAR.TR2UK(StokGC_Baslik.a_tarih) & "' as a_tarih,"
                        SQL_str = SQL_str & " ''" & " as a_cari_id,"
                        SQL_str = SQL_str & " " & NULN(ana_tablo, I, "a_ambar_id") & " as a_ambar_id,"

                        SQL_str = SQL_str & " 0 as a_isktop,"
                        SQL_str = SQL_str & " 0 as a_kdvtop,"
                        SQL_str = SQL_str & " 0 as a_tuttop,"
                        If StokGC_Baslik.a_sube_id = 0 Then
                            SQL_str = SQL_str & "  Null As a_sube_id, "
                        Else
                            SQL_str = SQL_str & "  " & StokGC_Baslik.a_sube_id & " as a_sube_id, "
                        End If
                        SQL_str = SQL_str & " " & KUL.KOD & " as a_cuser,"
                        SQL_str = SQL_str & " N'" & TTAR.TR2UK(Now.ToShortDateString) & "' as a_cdate,"
                        SQL_str = SQL_str & " N'" & Now.ToShortTimeString & "' as a_ctime,"
                        SQL_str = SQL_str & " " & KUL.KOD & " as a_muser,"
                        SQL_str = SQL_str & " N'" & TTAR.TR2UK(Now.ToShortDateString) & "' as a_mdate,"
                        SQL_str = SQL_str & " N'" & Now.ToShortTimeString & "' as a_mtime,"
                        SQL_str = SQL_str & " 0 as a_bloke,"
                        SQL_str = SQL_str & " 0 as a_kesin;"
                        SQL_KOS(SQL_str)

                        ' The entry row now carries the child stock at its own line quantity.
                        xDON = NULD(ana_tablo, I, "a_mik")

                        SQL_str = ""
                        SQL_str = "INSERT INTO " & KUL.tper & "stkhdet"
                        SQL_str = SQL_str & " (a_gc, a_tur, a_id, a_fattur, a_fatid, a_sira, a_sbrmmik, a_sbrm, a_sbrmcrp, a_sbrmfiy, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isktut, a_tutar, a_ack, a_bloke, a_sube_id, a_kesin) "
                        SQL_str = SQL_str & " Select "
                        SQL_str = SQL_str & " 'G' as a_gc,"
                        SQL_str = SQL_str & " " & 51 & " as a_tur,"
                        SQL_str = SQL_str & " " & KESME_FI_ID & " as a_id,"
                        SQL_str = SQL_str & " " & 51 & " as a_fattur,"
                        SQL_str = SQL_str & " " & KESME_FI_ID & " as a_fatid,"
                        SQL_str = SQL_str & " " & 1 & " as a_sira,"
                        SQL_str = SQL_str & " " & xDON & " as a_sbrmmik, "
                        ' The entry row uses the child's unit, with a price derived from the
                        ' parent's price and the volume.
                        SQL_str = SQL_str & " '" & SQL_Metin(NULA(ana_tablo, I, "a_birim")) & "' as a_sbrm, "
                        SQL_str = SQL_str & " " & 1 & " as a_sbrmcrp, "
                        If NULD(ana_tablo, I, "ANA_SAFIY") = 0 Then
                            SQL_str = SQL_str & " " & 0 & " as a_sbrmfiy, "
                        Else
                            SQL_str = SQL_str & " " & NULD(ana_tablo, I, "a_xen") * NULD(ana_tablo, I, "a_xboy") * NULD(ana_tablo, I, "a_xyuk") / 1000000 * NULD(ana_tablo, I, "ANA_SAFIY") & " as a_sbrmfiy, "
                        End If
                        SQL_str = SQL_str & " N'" & TTAR.TR2UK(StokGC_Baslik.a_tarih) & "' as a_tarih,"
                        SQL_str = SQL_str & " 0 as a_cari_id,"
                        SQL_str = SQL_str & " " & NULN(ana_tablo, I, "a_stok_id") & " as a_stok_id,"
                        SQL_str = SQL_str & " " & NULN(ana_tablo, I, "a_ambar_id") & " as a_ambar_id,"
                        SQL_str = SQL_str & " " & xDON & " as a_mik,"

                        If NULD(ana_tablo, I, "ANA_SAFIY") = 0 Then
                            SQL_str = SQL_str & " " & 0 & " as a_brmfiy,"
                        Else
                            SQL_str = SQL_str & " " & NULD(ana_tablo, I, "a_xen") * NULD(ana_tablo, I, "a_xboy") * NULD(ana_tablo, I, "a_xyuk") / 1000000 * NULD(ana_tablo, I, "ANA_SAFIY") & " as a_brmfiy,"
                        End If

                        SQL_str = SQL_str & " 0 as a_kdv,"
                        SQL_str = SQL_str & " 0 as a_kdvtut,"
                        SQL_str = SQL_str & " 0 as a_isk,"
                        SQL_str = SQL_str & " 0 as a_isktut,"
                        SQL_str = SQL_str & " " & DYDV_TMP & "  as a_tutar,"
                        SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_ack) & "' as a_ack,"
                        SQL_str = SQL_str & " 0 as a_bloke,"
                        If StokGC_Baslik.a_sube_id = 0 Then
                            SQL_str = SQL_str & "  Null As a_sube_id, "
                        Else
                            SQL_str = SQL_str & "  " & StokGC_Baslik.a_sube_id & " as a_sube_id, "
                        End If
                        SQL_str = SQL_str & " 0 as a_kesin"

                        If SQL_KOS(SQL_str) = True Then
                            ' The child enters the source line's depot.
                            BG.stok_miktar(NULN(ana_tablo, I, "a_stok_id"), xDON, "G+")
                            BG.depo_stok_miktar(NULN(ana_tablo, I, "a_ambar_id"), NULN(ana_tablo, I, "a_stok_id"), xDON, "G+")
                        End If
                        '######################################################
                        '######################################################

                        URETIM_FI_ID = TSAY.MAX_FIS_SC(52, 1)
                        SQL_str = ""
                        SQL_str = "INSERT INTO " & KUL.tper & "stkhmas"
                        SQL_str = SQL_str & " (a_yer, a_yertur, a_yerid, a_gc, a_tur, a_id, a_kod, a_bno, a_ack, a_tarih, a_cari_id, a_ambar_id, a_isktop, a_kdvtop, a_tuttop, a_sube_id, a_cuser, a_cdate, a_ctime, a_muser, a_mdate, a_mtime, a_bloke, a_kesin) "

                        SQL_str = SQL_str & " Select "
                        SQL_str = SQL_str & " 'BOYUT' as a_yer,"
                        SQL_str = SQL_str & " " & Ftur & " as a_yertur,"
                        SQL_str = SQL_str & " " & FId & " as a_yerid,"
                        SQL_str = SQL_str & " 'C' as a_gc,"

                        SQL_str = SQL_str & " 52 as a_tur,"
                        SQL_str = SQL_str & " " & URETIM_FI_ID & " as a_id,"
                        SQL_str = SQL_str & " N'BOY-" & URETIM_FI_ID & "' as a_kod,"
                        SQL_str = SQL_str & " N'BOY-" & URETIM_FI_ID & "' as a_bno,"
                        SQL_str = SQL_str & " N'Boyutlu Satış Üretime Çıkışı' as a_ack,"
                        SQL_str = SQL_str & " N'" & TTAR.TR2UK(StokGC_Baslik.a_tarih) & "' as a_tarih,"
                        SQL_str = SQL_str & " ''" & " as a_cari_id,"
                        SQL_str = SQL_str & " " & NULN(ana_tablo, I, "a_ambar_id") & " as a_ambar_id,"

                        SQL_str = SQL_str & " 0 as a_isktop,"
                        SQL_str = SQL_str & " 0 as a_kdvtop,"
                        SQL_str = SQL_str & " 0 as a_tuttop,"
                        If StokGC_Baslik.a_sube_id = 0 Then
                            SQL_str = SQL_str & "  Null As a_sube_id, "
                        Else
                            SQL_str = SQL_str & "  " & StokGC_Baslik.a_sube_id & " as a_sube_id, "
                        End If
                        SQL_str = SQL_str & " " & KUL.KOD & " as a_cuser,"
                        SQL_str = SQL_str & " N'" & TTAR.TR2UK(Now.ToShortDateString) & "' as a_cdate,"
                        SQL_str = SQL_str & " N'" & Now.ToShortTimeString & "' as a_ctime,"
                        SQL_str = SQL_str & " " & KUL.KOD & " as a_muser,"
                        SQL_str = SQL_str & " N'" & TTAR.TR2UK(Now.ToShortDateString) & "' as a_mdate,"
                        SQL_str = SQL_str & " N'" & Now.ToShortTimeString & "' as a_mtime,"
                        SQL_str = SQL_str & " 0 as a_bloke,"
                        SQL_str = SQL_str & " 0 as a_kesin;"
                        SQL_KOS(SQL_str)

                        ' The volume is computed the same way as in the other branch.
                        xDON = NULD(ana_tablo, I, "a_xen") * NULD(ana_tablo, I, "a_xboy") * NULD(ana_tablo, I, "a_xyuk") / 1000000
                        xDON = xDON * NULD(ana_tablo, I, "a_mik")

                        SQL_str = ""
                        SQL_str = "INSERT INTO " & KUL.tper & "stkhdet"
                        SQL_str = SQL_str & " (a_gc, a_tur, a_id, a_fattur, a_fatid, a_sira, a_sbrmmik, a_sbrm, a_sbrmcrp, a_sbrmfiy, a_tarih, a_cari_id, a_stok_id, a_ambar_id, a_mik, a_brmfiy, a_kdv, a_kdvtut, a_isk, a_isktut, a_tutar, a_ack, a_bloke, a_sube_id, a_kesin) "
                        SQL_str = SQL_str & " Select "
                        SQL_str = SQL_str & " 'C' as a_gc,"
                        SQL_str = SQL_str & " " & 52 & " as a_tur,"
                        SQL_str = SQL_str & " " & URETIM_FI_ID & " as a_id,"
                        SQL_str = SQL_str & " " & 52 & " as a_fattur,"
                        SQL_str = SQL_str & " " & URETIM_FI_ID & " as a_fatid,"
                        SQL_str = SQL_str & " " & 1 & " as a_sira,"
                        SQL_str = SQL_str & " " & xDON & " as a_sbrmmik, "
                        SQL_str = SQL_str & " '" & SQL_Metin(NULA(ana_tablo, I, "ANA_SBRM")) & "' as a_sbrm, "
                        SQL_str = SQL_str & " " & 1 & " as a_sbrmcrp, "
                        SQL_str = SQL_str & " " & NULD(ana_tablo, I, "ANA_SAFIY") & " as a_sbrmfiy, "
                        SQL_str = SQL_str & " N'" & TTAR.TR2UK(StokGC_Baslik.a_tarih) & "' as a_tarih,"
                        SQL_str = SQL_str & " 0 as a_cari_id,"
                        SQL_str = SQL_str & " " & NULN(ana_tablo, I, "ANA_SID") & " as a_stok_id,"
                        SQL_str = SQL_str & " " & NULN(ana_tablo, I, "a_ambar_id") & " as a_ambar_id,"
                        SQL_str = SQL_str & " " & xDON & " as a_mik,"
                        SQL_str = SQL_str & " " & NULD(ana_tablo, I, "ANA_SAFIY") & " as a_brmfiy,"
                        SQL_str = SQL_str & " 0 as a_kdv,"
                        SQL_str = SQL_str & " 0 as a_kdvtut,"
                        SQL_str = SQL_str & " 0 as a_isk,"
                        SQL_str = SQL_str & " 0 as a_isktut,"
                        ' Example: a parent price of 25 and a volume of 2 give an a_tutar of 50.
                        SQL_str = SQL_str & " " & NULD(ana_tablo, I, "ANA_SAFIY") * xDON & "  as a_tutar,"
                        SQL_str = SQL_str & " N'" & SQL_Metin(StokGC_Baslik.a_ack) & "' as a_ack,"
                        SQL_str = SQL_str & " 0 as a_bloke,"
                        If StokGC_Baslik.a_sube_id = 0 Then
                            SQL_str = SQL_str & "  Null As a_sube_id, "
                        Else
                            SQL_str = SQL_str & "  " & StokGC_Baslik.a_sube_id & " as a_sube_id, "
                        End If
                        SQL_str = SQL_str & " 0 as a_kesin"
                        If SQL_KOS(SQL_str) = True Then
                            ' The parent's volume leaves the source line's depot.
                            BG.stok_miktar(NULN(ana_tablo, I, "ANA_SID"), xDON, "C+")
                            BG.depo_stok_miktar(NULN(ana_tablo, I, "a_ambar_id"), NULN(ana_tablo, I, "ANA_SID"), xDON, "C+")
                        End If
                    Next I
                End If
        End Select

    End Sub

    ''' <summary>
    ''' For every line's stock card, recalculates three cost figures with maliyet modes 1, 2 and 3
    ''' as of the document date. Each figure is stored on the stock card together with that date. A
    ''' stock id that appears on several lines is recalculated once per line. The method ends with a
    ''' message box.
    ''' </summary>
    Public Sub HIZ_MALIYET()
        Dim MALIYET_TUT As Double
        Dim MALTURU1, MALTURU2 As String
        Dim aid As Long
        Dim SQL_str As String
        Dim deger As Integer = 0
        aid = 0
        SQL_str = ""
        MALIYET_TUT = 0
        MALTURU1 = ""
        MALTURU2 = ""

        ' Both cost type arguments come from the same dictionary lookup of "Son Alış Fiyatı" in
        ' the current language.
        MALTURU1 = Sozlukde_Bul("Son Alış Fiyatı", L_LISAN)
        MALTURU2 = Sozlukde_Bul("Son Alış Fiyatı", L_LISAN)

        ' Every line is processed, including repeats of the same stock, so a repeated stock gets
        ' the same three figures written again.
        For deger = 0 To StokGC_Satirlari.Count - 1

            aid = StokGC_Satirlari(deger).a_stok_id

            MALIYET_TUT = maliyet(aid, 1, StokGC_Baslik.a_tarih, MALTURU1, MALTURU2)

            SQL_str = ""
            ' The stock card lives in the stok table with the KUL.tfrm prefix, while the document
            ' tables use KUL.tper.
            SQL_str = "Update " & KUL.tfrm & "stok"
            SQL_str = SQL_str & " SET a_mailkgilkc = " & MALIYET_TUT & ", "
            SQL_str = SQL_str & " a_mailkgilkctar = N'" & TTAR.TR2UK(StokGC_Baslik.a_tarih) & "'"
            SQL_str = SQL_str & " WHERE(a_id = " & aid & ")"
            SQL_KOS(SQL_str, False)

            MALIYET_TUT = maliyet(aid, 2, StokGC_Baslik.a_tarih, MALTURU1, MALTURU2)

            SQL_str = ""
            SQL_str = "Update " & KUL.tfrm & "stok"
            SQL_str = SQL_str & " SET a_masongilkc = " & MALIYET_TUT & ", "
            SQL_str = SQL_str & " a_masongilkctar = N'" & TTAR.TR2UK(StokGC_Baslik.a_tarih) & "'"
            SQL_str = SQL_str & " WHERE(a_id = " & aid & ")"
            SQL_KOS(SQL_str, False)

            MALIYET_TUT = maliyet(aid, 3, StokGC_Baslik.a_tarih, MALTURU1, MALTURU2)

            SQL_str = ""
            SQL_str = "Update " & KUL.tfrm & "stok"
            SQL_str = SQL_str & " SET a_mayuragort = " & MALIYET_TUT & ", "
            SQL_str = SQL_str & " a_mayuragorttar = N'" & TTAR.TR2UK(StokGC_Baslik.a_tarih) & "'"
            SQL_str = SQL_str & " WHERE(a_id = " & aid & ")"
            SQL_KOS(SQL_str, False)
        Next

        ' The message box appears once, after all lines are done, even when there are no lines at
        ' all.
        MKUTU("Maliyetlendirme Tamamlandı", "T", "Bilgi")
    End Sub

    ''' <summary>
    ''' Doubles single quotes so a text value can sit inside an N'...' literal without ending it.
    ''' Example: it's becomes it''s. The text fields of the header and lines go through it, while
    ''' dates go through TTAR.TR2UK instead.
    ''' </summary>
    Private Function SQL_Metin(ByVal Deger As String) As String
        ' Only single quotes are changed, and every other character passes through unchanged.
        Return Replace(Deger, "'", "''")
    End Function

#End Region

#Region "Veri Master, Detay  tanımları"

    ''' <summary>
    ''' Header record of a document. Its fields are Friend so that the outer class can fill them
    ''' straight from the database. The properties cut text to the column lengths, for example 50
    ''' characters for numbers and names and 10 for dates.
    ''' </summary>
    Public Class Veri_Master
        ''' <summary>
        ''' a_gc is set only by StokGC_Ekle. StokGC_Bul does not read it, so after a load it keeps
        ''' its earlier value.
        ''' </summary>
        Friend a_gc As String = ""
        ''' <summary>
        ''' a_tur and a_id together key the header in stkhmas. Lines stored for this document carry
        ''' the same pair in their own a_tur and a_id.
        ''' </summary>
        Friend a_tur As Long = 0
        Friend a_id As Long = 0

        Friend a_kod As String = ""
        Friend a_bno As String = ""
        Friend a_irsaliye As String = ""
        Friend a_vadetarihi As String = ""
        Friend a_irsaliyetar As String = ""

        Friend a_fatbag As Long = 0
        Friend a_ack As String = ""
        Friend a_tarih As String = ""
        Friend a_cari_id As Long = 0
        Friend a_ambar_id As Long = 0
        Friend a_oplan_id As Long = 0
        Friend a_giskonto As Double = 0
        ''' <summary>
        ''' It starts at F5, the same value that Temizle restores.
        ''' </summary>
        Friend a_gisktur As String = "F5"
        Friend a_isktop As Double = 0
        Friend a_kdvtop As Double = 0
        Friend a_otvtop As Double = 0
        Friend a_tuttop As Double = 0

        Friend a_cuser As Long = 0
        Friend a_cdate As String = ""
        Friend a_ctime As String = ""
        Friend a_muser As Long = 0
        Friend a_mdate As String = ""
        Friend a_mtime As String = ""

        Friend a_bloke As Long = 0
        Friend a_kesin As Long = 0
        Friend a_ciktur As String = ""

        Friend a_fcari As String = ""
        Friend a_fadres1 As String = ""
        Friend a_fadres2 As String = ""
        Friend a_fvno As String = ""
        Friend a_fvda As String = ""
        Friend a_ka As String = ""
        Friend a_personel As Long = 0

        Friend mf_tur As Long = 0
        Friend mf_id As Long = 0

        Friend a_fattur As Long = 0
        Friend a_katur As Long = 0
        Friend a_kayer As Long = 0
        Friend a_taksay As Long = 0
        Friend a_komtut As Double = 0
        Friend a_dkatur As Long = 0
        Friend a_dkayer As Long = 0
        Friend a_dtaksay As Long = 0
        Friend a_harpuan As Double = 0
        Friend a_kdvtevora As Double = 0
        Friend a_kdvtevtut As Double = 0
        Friend a_yazsay As Long = 0

        Friend a_indirtop As Double = 0
        Friend a_masraftop As Double = 0
        Friend a_kdvyuv As Double = 0
        Friend a_yer As String = ""
        Friend a_yerid As Long = 0
        Friend a_yertur As Long = 0
        Friend a_oivt As Double = 0
        Friend a_adresid As Long = 0
        Friend a_sipno As String = ""
        Friend a_did As Long = 0
        Friend a_dtut As Double = 0
        Friend a_dkur As Double = 0
        Friend a_kalisktop As Double = 0

        Friend a_sube_id As Long = 0
        Friend a_var_id As Long = 0
        Friend a_fl_id As Long = 0

        Friend a_stopajoran As Double = 0
        Friend a_stopajtutar As Double = 0
        Friend a_meraoran As Double = 0
        Friend a_meratutar As Double = 0
        Friend a_bagkuroran As Double = 0
        Friend a_bagkurtutar As Double = 0
        Friend a_topkes As Double = 0

        Friend a_oran1 As Double = 0
        Friend a_tutar1 As Double = 0
        Friend a_oran2 As Double = 0
        Friend a_tutar2 As Double = 0

        Friend x_uyarikontrol As Integer = 0
        Friend x_risklimitkontrol As Integer = 0

        ''' <summary>
        ''' This reads 'C' or 'G' after StokGC_Ekle. After StokGC_Bul alone it keeps whatever a_gc
        ''' held before.
        ''' </summary>
        Public ReadOnly Property Giris_Cikis() As String
            Get
                Return a_gc
            End Get
        End Property
        ''' <summary>
        ''' Setting the type alone does not save anything. StokGC_Ekle uses the type to choose the
        ''' direction ('C' or 'G') and the id series.
        ''' </summary>
        Public Property StokGC_Turu() As Long
            Get
                Return a_tur
            End Get
            Set(ByVal value As Long)
                ' Only the type is set here. a_id and a_gc are left as they are.
                a_tur = value
            End Set
        End Property
        ''' <summary>
        ''' Read-only, because a_id is set only by StokGC_Bul and StokGC_Ekle.
        ''' </summary>
        Public ReadOnly Property StokGC_Id() As Long
            Get
                Return a_id
            End Get
        End Property
        Public Property Islem_Nosu() As String
            Get
                Return a_kod
            End Get
            Set(ByVal value As String)
                ' Mid(value, 1, 50) keeps at most the first 50 characters, and shorter text is
                ' unchanged.
                a_kod = Mid(value, 1, 50)
            End Set
        End Property
        Public Property Belge_Nosu() As String
            Get
                Return a_bno
            End Get
            Set(ByVal value As String)
                a_bno = Mid(value, 1, 50)
            End Set
        End Property
        Public Property Irsaliye_Nosu() As String
            Get
                Return a_irsaliye
            End Get
            Set(ByVal value As String)
                a_irsaliye = Mid(value, 1, 50)
            End Set
        End Property
        ''' <summary>
        ''' Dates are kept as text of at most 10 characters and converted with TTAR.TR2UK when
        ''' written.
        ''' </summary>
        Public Property Vade_Tarihi() As String
            Get
                Return a_vadetarihi
            End Get
            Set(ByVal value As String)
                a_vadetarihi = Mid(value, 1, 10)
            End Set
        End Property
        Public Property Irsaliye_Tarihi() As String
            Get
                Return a_irsaliyetar
            End Get
            Set(ByVal value As String)
                a_irsaliyetar = Mid(value, 1, 10)
            End Set
        End Property
        Public Property StokGC_Baglantisi() As Long
            Get
                Return a_fatbag
            End Get
            Set(ByVal value As Long)
                a_fatbag = value
            End Set
        End Property
        Public Property Aciklaması() As String
            Get
                Return a_ack
            End Get
            Set(ByVal value As String)
                ' The description is cut to its first 100 characters.
                a_ack = Mid(value, 1, 100)
            End Set
        End Property
        Public Property Tarihi() As String
            Get
                Return a_tarih
            End Get
            Set(ByVal value As String)
                a_tarih = Mid(value, 1, 10)
            End Set
        End Property
        Public Property Cari_Id() As Long
            Get
                Return a_cari_id
            End Get
            Set(ByVal value As Long)
                a_cari_id = value
            End Set
        End Property
        ''GIRIS DEPO
        Public Property Depo_Id() As Long
            Get
                ' StokGC_Hesapla copies this depot into lines that have none. StokGC_Ekle falls
                ' back to KUL.ID_DEPO when it is 0.
                Return a_ambar_id
            End Get
            Set(ByVal value As Long)
                a_ambar_id = value
            End Set
        End Property
        ''CIKIS DEPO
        Public Property Depo_Id_Ters() As Long
            Get
                Return a_oplan_id
            End Get
            Set(ByVal value As Long)
                a_oplan_id = value
            End Set
        End Property
        ''' <summary>
        ''' This is an amount, not a rate. Genel_Iskonto_Hesapla turns it into a rate on each line.
        ''' </summary>
        Public Property Genel_Iskontosu() As Double
            Get
                Return a_giskonto
            End Get
            Set(ByVal value As Double)
                a_giskonto = value
            End Set
        End Property
        Public Property Genel_Iskonto_Turu() As String
            Get
                ' An empty type reads as F5, the same default Temizle sets.
                If a_gisktur = "" Then a_gisktur = "F5"
                Return a_gisktur
            End Get
            Set(ByVal value As String)
                ' Only F5 and SF5 are kept, in upper or lower case, and anything else becomes F5.
                Select Case value
                    Case "F5", "f5"
                        value = "F5"
                    Case "SF5", "sf5"
                        value = "SF5"
                    Case Else
                        value = "F5"
                End Select
                a_gisktur = value
            End Set
        End Property
        Public ReadOnly Property Iskonto_Toplam_Tutari() As Double
            Get
                ' The totals are read-only here. StokGC_Hesapla computes them from the lines.
                Return a_isktop
            End Get
        End Property
        Public ReadOnly Property Kdv_Toplam_Tutari() As Double
            Get
                Return a_kdvtop
            End Get
        End Property
        Public ReadOnly Property Ozel_Tuketim_Vergisi_Tutari() As Double
            Get
                Return a_otvtop
            End Get
        End Property
        Public ReadOnly Property Genel_Toplam() As Double
            Get
                ' After a KDV withholding, the grand total is already reduced by the withheld
                ' share.
                Return a_tuttop
            End Get
        End Property
        Public ReadOnly Property Ekleyen_User_Id() As Long
            Get
                Return a_cuser
            End Get
        End Property
        Public ReadOnly Property Eklendigi_Tarih() As String
            Get
                Return a_cdate
            End Get
        End Property
        Public ReadOnly Property Eklendigi_Saat() As String
            Get
                Return a_ctime
            End Get
        End Property
        Public ReadOnly Property Guncelleyen_User_Id() As Long
            Get
                Return a_muser
            End Get
        End Property
        Public ReadOnly Property Guncelleme_Tarih() As String
            Get
                Return a_mdate
            End Get
        End Property
        Public ReadOnly Property Guncelleme_Saat() As String
            Get
                Return a_mtime
            End Get
        End Property
        Public Property Bloke() As Long
            Get
                ' The header's block flag is written on insert and on update.
                Return a_bloke
            End Get
            Set(ByVal value As Long)
                a_bloke = value
            End Set
        End Property
        ''' <summary>
        ''' Read-only here. StokGC_Ekle always writes 0, and StokGC_Guncelle refuses documents where
        ''' this is non-zero.
        ''' </summary>
        Public ReadOnly Property Kesin() As Long
            Get
                Return a_kesin
            End Get
        End Property
        Public Property Cikti_Turu() As String
            Get
                Return a_ciktur
            End Get
            Set(ByVal value As String)
                ' The output type is cut to 20 characters.
                a_ciktur = Mid(value, 1, 20)
            End Set
        End Property
        Public Property StokGC_Cari_Adi() As String
            Get
                Return a_fcari
            End Get
            Set(ByVal value As String)
                a_fcari = Mid(value, 1, 50)
            End Set
        End Property
        Public Property StokGC_Cari_AdresSat1() As String
            Get
                Return a_fadres1
            End Get
            Set(ByVal value As String)
                a_fadres1 = Mid(value, 1, 50)
            End Set
        End Property
        Public Property StokGC_Cari_AdresSat2() As String
            Get
                Return a_fadres2
            End Get
            Set(ByVal value As String)
                a_fadres2 = Mid(value, 1, 50)
            End Set
        End Property
        Public Property StokGC_Cari_VergiNo() As String
            Get
                Return a_fvno
            End Get
            Set(ByVal value As String)
                a_fvno = Mid(value, 1, 50)
            End Set
        End Property
        Public Property StokGC_Cari_VergiDairesi() As String
            Get
                Return a_fvda
            End Get
            Set(ByVal value As String)
                a_fvda = Mid(value, 1, 50)
            End Set
        End Property
        Public Property Acik_Kapali() As String
            Get
                Return a_ka
            End Get
            Set(ByVal value As String)
                ' Only the first character is kept.
                a_ka = Mid(value, 1, 1)
            End Set
        End Property
        Public Property Personel_Id() As Long
            Get
                Return a_personel
            End Get
            Set(ByVal value As Long)
                a_personel = value
            End Set
        End Property
        Public ReadOnly Property Muhasebe_Fis_Turu() As Long
            Get
                Return mf_tur
            End Get
        End Property
        Public ReadOnly Property Muhasebe_Fis_Id() As Long
            Get
                Return mf_id
            End Get
        End Property
        Public Property StokGC_Grup_Turu() As Long
            Get
                ' This is the header's own a_fattur, written on insert and on update. It is
                ' separate from the a_fattur on each line, which StokGC_Bul uses to find the
                ' lines.
                Return a_fattur
            End Get
            Set(ByVal value As Long)
                a_fattur = value
            End Set
        End Property
        Public Property Kapama_Turu() As Long
            Get
                Return a_katur
            End Get
            Set(ByVal value As Long)
                a_katur = value
            End Set
        End Property
        Public Property Kapama_Yeri() As Long
            Get
                Return a_kayer
            End Get
            Set(ByVal value As Long)
                a_kayer = value
            End Set
        End Property
        Public Property Kapama_Taksit_Sayisi() As Long
            Get
                Return a_taksay
            End Get
            Set(ByVal value As Long)
                a_taksay = value
            End Set
        End Property
        Public Property Komisyon_Tutari() As Double
            Get
                Return a_komtut
            End Get
            Set(ByVal value As Double)
                a_komtut = value
            End Set
        End Property
        Public Property Puan_Kapama_Turu() As Long
            Get
                Return a_dkatur
            End Get
            Set(ByVal value As Long)
                a_dkatur = value
            End Set
        End Property
        Public Property Puan_Kapama_Yeri() As Long
            Get
                Return a_dkayer
            End Get
            Set(ByVal value As Long)
                a_dkayer = value
            End Set
        End Property
        Public Property Puan_Kapama_Taksit_Sayisi() As Long
            Get
                Return a_dtaksay
            End Get
            Set(ByVal value As Long)
                a_dtaksay = value
            End Set
        End Property
        Public ReadOnly Property Hareket_Puani() As Double
            Get
                Return a_harpuan
            End Get
        End Property
        ''' <summary>
        ''' A percentage of the KDV total. StokGC_Hesapla takes that share off both the KDV total
        ''' and the grand total.
        ''' </summary>
        Public Property Kdv_Tevkifat_Orani() As Double
            Get
                Return a_kdvtevora
            End Get
            Set(ByVal value As Double)
                a_kdvtevora = value
            End Set
        End Property
        Public ReadOnly Property Kdv_Tevkifat_Tuari() As Double
            Get
                Return a_kdvtevtut
            End Get
        End Property
        Public ReadOnly Property Yazdirma_Sayisi() As Long
            Get
                Return a_yazsay
            End Get
        End Property
        Public ReadOnly Property Indirim_Toplam_Tutari() As Double
            Get
                Return a_indirtop
            End Get
        End Property
        Public ReadOnly Property Masraf_Toplam_Tutari() As Double
            Get
                Return a_masraftop
            End Get
        End Property
        Public ReadOnly Property Kdv_Yuvarlama_Tutari() As Double
            Get
                Return a_kdvyuv
            End Get
        End Property
        Public Property Islem_Yeri() As String
            Get
                Return a_yer
            End Get
            Set(ByVal value As String)
                a_yer = Mid(value, 1, 50)
            End Set
        End Property
        Public Property Islem_Yeri_Id() As Long
            Get
                Return a_yerid
            End Get
            Set(ByVal value As Long)
                a_yerid = value
            End Set
        End Property
        Public Property Islem_Yeri_Tur() As Long
            Get
                Return a_yertur
            End Get
            Set(ByVal value As Long)
                a_yertur = value
            End Set
        End Property
        Public Property Ozel_Iletisim_Vergi_Orani() As Double
            Get
                ' Whatever the property name says, StokGC_Hesapla stores the summed ÖİV amount of
                ' the counted lines in this field.
                Return a_oivt
            End Get
            Set(ByVal value As Double)
                a_oivt = value
            End Set
        End Property
        Public Property Adres_Id() As Long
            Get
                Return a_adresid
            End Get
            Set(ByVal value As Long)
                a_adresid = value
            End Set
        End Property
        Public Property Siparis_Nosu() As String
            Get
                Return a_sipno
            End Get
            Set(ByVal value As String)
                a_sipno = Mid(value, 1, 50)
            End Set
        End Property
        Public Property Doviz_Id() As Long
            Get
                Return a_did
            End Get
            Set(ByVal value As Long)
                a_did = value
            End Set
        End Property
        Public ReadOnly Property Doviz_Tutari() As Double
            Get
                Return a_dtut
            End Get
        End Property
        Public Property Doviz_Kuru() As Double
            Get
                Return a_dkur
            End Get
            Set(ByVal value As Double)
                a_dkur = value
            End Set
        End Property
        Public ReadOnly Property Kalem_Iskonto_Tutari() As Double
            Get
                Return a_kalisktop
            End Get
        End Property
        Public Property Sube_Id() As Long
            Get
                ' On insert a zero branch is written as NULL, and on update as 0.
                Return a_sube_id
            End Get
            Set(ByVal value As Long)
                a_sube_id = value
            End Set
        End Property
        Public Property Vardiya_Id() As Long
            Get
                Return a_var_id
            End Get
            Set(ByVal value As Long)
                a_var_id = value
            End Set
        End Property
        Public Property Fiyat_Listesi_Id() As Long
            Get
                Return a_fl_id
            End Get
            Set(ByVal value As Long)
                a_fl_id = value
            End Set
        End Property
        Public Property Kes_Stopaj_Oran() As Double
            Get
                Return a_stopajoran
            End Get
            Set(ByVal value As Double)
                a_stopajoran = value
            End Set
        End Property
        Public ReadOnly Property Kes_Stopaj_Tutari() As Double
            Get
                Return a_stopajtutar
            End Get
        End Property
        Public Property Kes_Mera_Oran() As Double
            Get
                Return a_meraoran
            End Get
            Set(ByVal value As Double)
                a_meraoran = value
            End Set
        End Property
        Public ReadOnly Property Kes_Mera_Tutari() As Double
            Get
                Return a_meratutar
            End Get
        End Property
        Public Property Kes_Bagkur_Oran() As Double
            Get
                Return a_bagkuroran
            End Get
            Set(ByVal value As Double)
                a_bagkuroran = value
            End Set
        End Property
        Public ReadOnly Property Kes_Bagkur_Tutari() As Double
            Get
                Return a_bagkurtutar
            End Get
        End Property
        ''' <summary>
        ''' None of the three deduction amounts is assigned in this class, so the sum stays 0 unless
        ''' they are set from outside it.
        ''' </summary>
        Public ReadOnly Property Kes_Kesinti_Toplami() As Double
            Get
                Return a_stopajtutar + a_meratutar + a_bagkurtutar
            End Get
        End Property
        Public Property GM_Kes_Oran1() As Double
            Get
                Return a_oran1
            End Get
            Set(ByVal value As Double)
                a_oran1 = value
            End Set
        End Property
        Public ReadOnly Property GM_Kes_Tutar1() As Double
            Get
                Return a_tutar1
            End Get
        End Property
        Public Property GM_Kes_Oran2() As Double
            Get
                Return a_oran2
            End Get
            Set(ByVal value As Double)
                a_oran2 = value
            End Set
        End Property
        Public ReadOnly Property GM_Kes_Tutar2() As Double
            Get
                Return a_tutar2
            End Get
        End Property
        Public ReadOnly Property GM_Kes_TopTut() As Double
            Get
                ' This is the sum of the two amounts, and nothing in this class assigns either of
                ' them.
                Return a_tutar1 + a_tutar2
            End Get
        End Property
        Public Property Uyari_Kontrol() As Long
            Get
                Return x_uyarikontrol
            End Get
            Set(ByVal value As Long)
                x_uyarikontrol = value
            End Set
        End Property
        Public Property RiskLimit_Kontrol() As Long
            Get
                Return x_risklimitkontrol
            End Get
            Set(ByVal value As Long)
                x_risklimitkontrol = value
            End Set
        End Property
        ''' <summary>
        ''' Resets every header field, including the general discount type back to F5.
        ''' StokGC_Satirlari is not touched; use StokGC_Satirlari_Temizle for that.
        ''' </summary>
        Friend Sub Temizle()
            a_gc = ""
            ' a_tur and a_id become 0, the state that every save and delete method here rejects.
            a_tur = 0
            a_id = 0

            a_kod = ""
            a_bno = ""
            a_irsaliye = ""
            a_vadetarihi = ""
            a_irsaliyetar = ""

            a_fatbag = 0
            a_ack = ""
            a_tarih = ""
            a_cari_id = 0
            a_ambar_id = 0
            a_oplan_id = 0
            a_giskonto = 0
            a_gisktur = "F5"
            a_isktop = 0
            a_kdvtop = 0
            a_otvtop = 0
            a_tuttop = 0

            a_cuser = 0
            a_cdate = ""
            a_ctime = ""
            a_muser = 0
            a_mdate = ""
            a_mtime = ""

            a_bloke = 0
            a_kesin = 0
            a_ciktur = ""

            a_fcari = ""
            a_fadres1 = ""
            a_fadres2 = ""
            a_fvno = ""
            a_fvda = ""
            a_ka = ""
            a_personel = 0

            mf_tur = 0
            mf_id = 0

            a_fattur = 0
            a_katur = 0
            a_kayer = 0
            a_taksay = 0
            a_komtut = 0
            a_dkatur = 0
            a_dkayer = 0
            a_dtaksay = 0
            a_harpuan = 0
            a_kdvtevora = 0
            a_kdvtevtut = 0
            a_yazsay = 0

            a_indirtop = 0
            a_masraftop = 0
            a_kdvyuv = 0
            a_yer = ""
            a_yerid = 0
            a_yertur = 0
            a_oivt = 0
            a_adresid = 0
            a_sipno = ""
            a_did = 0
            a_dtut = 0
            a_dkur = 0
            a_kalisktop = 0

            a_sube_id = 0
            a_var_id = 0
            a_fl_id = 0

            a_stopajoran = 0
            a_stopajtutar = 0
            a_meraoran = 0
            a_meratutar = 0
            a_bagkuroran = 0
            a_bagkurtutar = 0
            a_topkes = 0

            a_oran1 = 0
            a_tutar1 = 0
            a_oran2 = 0
            a_tutar2 = 0

            x_uyarikontrol = 0
            x_risklimitkontrol = 0

        End Sub
    End Class
    ''' <summary>
    ''' One line of a document. x_statu tells StokGC_Guncelle whether the row already exists (1) or
    ''' must be inserted (0).
    ''' </summary>
    Public Class Veri_Detay
        ''' <summary>
        ''' a_gc stays empty on loaded and added lines. The stored row takes its a_gc from the
        ''' header when it is inserted.
        ''' </summary>
        Friend a_gc As String = ""
        Friend a_tur As Long = 0
        Friend a_id As Long = 0
        ''' <summary>
        ''' a_sira is the row key within a document. StokGC_Ekle writes the list position to the
        ''' database without copying it back onto the object. StokGC_Guncelle sets it from the
        ''' stored maximum plus one.
        ''' </summary>
        Friend a_sira As Long = 0
        ''' <summary>
        ''' An order number of 0 makes the inserts use a_sira instead, and makes the update leave
        ''' the stored value alone.
        ''' </summary>
        Friend a_sirano As Long = 0
        Friend a_tarih As String = ""
        Friend a_cari_id As Long = 0
        Friend a_stok_id As Long = 0
        Friend a_ambar_id As Long = 0
        ''' <summary>
        ''' The quantity in the stock's base unit, rebuilt on each calculation as a_sbrmmik ×
        ''' a_sbrmcrp. stok_yansit moves exactly this value.
        ''' </summary>
        Friend a_mik As Double = 0
        Friend a_brmfiy As Double = 0
        Friend a_kdv As Double = 0
        Friend a_kdvtut As Double = 0
        ''' <summary>
        ''' a_isk, a_isk1 and a_isk2 are discount rates 1 to 3, exposed as Satir_Iskonto_1_Oran to
        ''' Satir_Iskonto_3_Oran.
        ''' </summary>
        Friend a_isk As Double = 0
        Friend a_isk1 As Double = 0
        Friend a_isk2 As Double = 0
        Friend a_isktut As Double = 0
        Friend a_otv As Double = 0
        Friend a_otvtut As Double = 0
        Friend a_tutar As Double = 0
        Friend a_ack As String = ""
        Friend a_durum As String = ""
        Friend a_perid As Long = 0
        Friend a_atar As String = ""
        Friend a_bloke As Long = 0
        Friend a_kesin As Long = 0
        Friend a_did As Long = 0
        Friend a_dtut As Double = 0
        Friend a_dkur As Double = 0
        ''' <summary>
        ''' A fixed discount amount that StokGC_Satir_Hesapla turns into a_isk and then clears.
        ''' </summary>
        Friend a_indirim As Double = 0
        Friend a_masraf As Double = 0
        Friend a_isk3 As Double = 0
        Friend a_isk4 As Double = 0
        Friend a_isk5 As Double = 0
        Friend a_masmer As Long = 0
        Friend a_masyer As Long = 0
        Friend a_fatfiyat As Double = 0
        Friend a_fateh As String = ""
        Friend a_fattur As Long = 0
        Friend a_fatid As Long = 0

        Friend a_sbrm As String = ""
        ''' <summary>
        ''' The unit multiplier. 0 is forced to 1 during calculation, and a_brmfiy is a_sbrmfiy
        ''' divided by it.
        ''' </summary>
        Friend a_sbrmcrp As Double = 0
        Friend a_sbrmmik As Double = 0
        Friend a_sbrmfiy As Double = 0
        Friend a_oivy As Double = 0
        Friend a_oivt As Double = 0

        Friend a_gsisko As Double = 0
        Friend a_gsiskt As Double = 0
        ''' <summary>
        ''' The a_sira of the line this one is linked to. Non-zero lines are left out of the header
        ''' totals, and StokGC_Satir_Sil deletes them with their target line.
        ''' </summary>
        Friend a_refsira As Long = 0
        Friend a_sube_id As Long = 0

        ''' <summary>
        ''' x_statu 0 makes StokGC_Guncelle insert the line, and 1 makes it update the stored row.
        ''' </summary>
        Friend x_statu As Long = 0
        Friend x_sip_tur As Long = 0
        Friend x_sip_id As Long = 0
        Friend x_sip_sira As Long = 0
        ''' <summary>
        ''' Gross plus ÖTV before discounts, set by StokGC_Satir_Hesapla and summed by
        ''' Genel_Iskonto_Hesapla as the base for spreading.
        ''' </summary>
        Friend x_stutar As Double = 0

        Friend a_asorti_mik As Long = 0
        Friend a_asorti_id As Long = 0
        Friend a_barkod As String = ""

        Public Property Siparis_Turu() As Long
            Get
                Return x_sip_tur
            End Get
            Set(ByVal value As Long)
                x_sip_tur = value
            End Set
        End Property
        Public Property Siparis_Id() As Long
            Get
                Return x_sip_id
            End Get
            Set(ByVal value As Long)
                x_sip_id = value
            End Set
        End Property
        Public Property Siparis_Sira() As Long
            Get
                Return x_sip_sira
            End Get
            Set(ByVal value As Long)
                x_sip_sira = value
            End Set
        End Property
        ''' <summary>
        ''' Becomes 1 after StokGC_Bul loads the line, or after StokGC_Guncelle inserts it.
        ''' </summary>
        Public ReadOnly Property X_SATIR_STATU() As Long
            Get
                ' This reads 0 for lines added through StokGC_Satir_Ekle until StokGC_Guncelle
                ' inserts them.
                Return x_statu
            End Get
        End Property
        Public ReadOnly Property Giris_Cikis() As String
            Get
                Return a_gc
            End Get
        End Property
        Public ReadOnly Property StokGC_Turu() As Long
            Get
                Return a_tur
            End Get
        End Property
        Public ReadOnly Property StokGC_Id() As Long
            Get
                Return a_id
            End Get
        End Property
        Public ReadOnly Property Satir_Sirasi() As Long
            Get
                Return a_sira
            End Get
        End Property
        Public Property Satir_Sira_No() As Long
            Get
                Return a_sirano
            End Get
            Set(ByVal value As Long)
                a_sirano = value
            End Set
        End Property
        Public ReadOnly Property Tarihi() As String
            Get
                Return a_tarih
            End Get
        End Property
        Public ReadOnly Property Cari_Id() As Long
            Get
                Return a_cari_id
            End Get
        End Property
        Public Property Stok_Id() As Long
            Get
                Return a_stok_id
            End Get
            Set(ByVal value As Long)
                a_stok_id = value
            End Set
        End Property
        Public Property Depo_Id() As Long
            Get
                Return a_ambar_id
            End Get
            Set(ByVal value As Long)
                a_ambar_id = value
            End Set
        End Property
        ''' <summary>
        ''' Read-only because StokGC_Satir_Hesapla rebuilds a_mik from the unit quantity and
        ''' multiplier; set Satir_Islem_Birim_Miktari instead.
        ''' </summary>
        Public ReadOnly Property Satir_Ana_Miktar() As Double
            Get
                Return a_mik
            End Get
        End Property
        Public ReadOnly Property Satir_Ana_Birim_Fiyati() As Double
            Get
                ' a_brmfiy is a_sbrmfiy divided by the multiplier. For example, a unit price of 50
                ' with multiplier 5 gives 10.
                Return a_brmfiy
            End Get
        End Property
        Public Property Satir_Kdv_Orani() As Double
            Get
                Return a_kdv
            End Get
            Set(ByVal value As Double)
                a_kdv = value
            End Set
        End Property
        Public ReadOnly Property Satir_Kdv_Tutari() As Double
            Get
                Return a_kdvtut
            End Get
        End Property
        Public Property Satir_Iskonto_1_Oran() As Double
            Get
                Return a_isk
            End Get
            Set(ByVal value As Double)
                ' StokGC_Satir_Hesapla can replace this rate when it converts a fixed discount
                ' amount into it.
                a_isk = value
            End Set
        End Property
        Public Property Satir_Iskonto_2_Oran() As Double
            Get
                Return a_isk1
            End Get
            Set(ByVal value As Double)
                a_isk1 = value
            End Set
        End Property
        Public Property Satir_Iskonto_3_Oran() As Double
            Get
                Return a_isk2
            End Get
            Set(ByVal value As Double)
                a_isk2 = value
            End Set
        End Property
        Public ReadOnly Property Satir_Iskonto_Tutari() As Double
            Get
                Return a_isktut
            End Get
        End Property
        Public Property Satir_Ozel_Tuketim_Vergisi_Orani() As Double
            Get
                Return a_otv
            End Get
            Set(ByVal value As Double)
                a_otv = value
            End Set
        End Property
        Public ReadOnly Property Satir_Ozel_Tuketim_Vergisi_Tutari() As Double
            Get
                Return a_otvtut
            End Get
        End Property
        Public ReadOnly Property Satir_Tutari() As Double
            Get
                Return a_tutar
            End Get
        End Property
        Public Property Satir_Aciklamasi() As String
            Get
                Return a_ack
            End Get
            Set(ByVal value As String)
                ' The line description is cut to 100 characters, and StokGC_Satir_Ekle fills an
                ' empty one from the stock card's name.
                a_ack = Mid(value, 1, 100)
            End Set
        End Property
        Public Property Satir_Durumu() As String
            Get
                Return a_durum
            End Get
            Set(ByVal value As String)
                a_durum = Mid(value, 1, 30)
            End Set
        End Property
        Public Property Satir_Personel_Id() As Long
            Get
                Return a_perid
            End Get
            Set(ByVal value As Long)
                a_perid = value
            End Set
        End Property
        Public Property Satir_Durum_Tarihi() As String
            Get
                Return a_atar
            End Get
            Set(ByVal value As String)
                a_atar = Mid(value, 1, 10)
            End Set
        End Property
        Public Property Bloke() As Long
            Get
                Return a_bloke
            End Get
            Set(ByVal value As Long)
                a_bloke = value
            End Set
        End Property
        Public ReadOnly Property Kesin() As Long
            Get
                Return a_kesin
            End Get
        End Property
        Public Property Satir_Doviz_Id() As Long
            Get
                Return a_did
            End Get
            Set(ByVal value As Long)
                a_did = value
            End Set
        End Property
        Public ReadOnly Property Satir_Doviz_Tutari() As Double
            Get
                Return a_dtut
            End Get
        End Property
        Public Property Satir_Doviz_Kuru() As Double
            Get
                ' A rate of 0 is turned into 1 during calculation, and StokGC_Hesapla forces it to
                ' 1 when the line has no currency.
                Return a_dkur
            End Get
            Set(ByVal value As Double)
                a_dkur = value
            End Set
        End Property
        Public ReadOnly Property Satir_Indirim_Tutari() As Double
            Get
                ' This reads 0 after any calculation, because the amount has been folded into
                ' a_isk.
                Return a_indirim
            End Get
        End Property
        Public ReadOnly Property Satir_Masraf_Tutar() As Double
            Get
                Return a_masraf
            End Get
        End Property
        Public Property Satir_Iskonto_4_Oran() As Double
            Get
                Return a_isk3
            End Get
            Set(ByVal value As Double)
                a_isk3 = value
            End Set
        End Property
        Public Property Satir_Iskonto_5_Oran() As Double
            Get
                Return a_isk4
            End Get
            Set(ByVal value As Double)
                a_isk4 = value
            End Set
        End Property
        Public Property Satir_Iskonto_6_Oran() As Double
            Get
                Return a_isk5
            End Get
            Set(ByVal value As Double)
                a_isk5 = value
            End Set
        End Property
        Public Property Masref_Merkezi() As Long
            Get
                Return a_masmer
            End Get
            Set(ByVal value As Long)
                a_masmer = value
            End Set
        End Property
        Public Property Masref_Yeri() As Long
            Get
                Return a_masyer
            End Get
            Set(ByVal value As Long)
                a_masyer = value
            End Set
        End Property
        Public Property StokGC_Fiyat() As Double
            Get
                Return a_fatfiyat
            End Get
            Set(ByVal value As Double)
                a_fatfiyat = value
            End Set
        End Property
        Public Property StokGC_Cikti() As String
            Get
                Return a_fateh
            End Get
            Set(ByVal value As String)
                ' This text is cut to 5 characters.
                a_fateh = Mid(value, 1, 5)
            End Set
        End Property
        Public ReadOnly Property Bagli_StokGC_Turu() As Long
            Get
                Return a_fattur
            End Get
        End Property
        Public ReadOnly Property Bagli_StokGC_Id() As Long
            Get
                Return a_fatid
            End Get
        End Property
        Public Property Satir_Islem_Birimi() As String
            Get
                Return a_sbrm
            End Get
            Set(ByVal value As String)
                ' The unit is cut to 30 characters. An empty unit defaults to Adet in
                ' StokGC_Satir_Ekle, or to the card's base unit in StokGC_Hesapla.
                a_sbrm = Mid(value, 1, 30)
            End Set
        End Property
        ''' <summary>
        ''' Read-only. A value of 0 is treated as 1 during calculation. In this class it is set by
        ''' StokGC_Bul from the stored row, and by StokGC_Hesapla when it fills missing unit fields.
        ''' </summary>
        Public ReadOnly Property Satir_Islem_Birim_Carpani() As Double
            Get
                Return a_sbrmcrp
            End Get
        End Property
        Public Property Satir_Islem_Birim_Miktari() As Double
            Get
                Return a_sbrmmik
            End Get
            Set(ByVal value As Double)
                ' Setting this drives a_mik. With multiplier 12, a unit quantity of 2 gives an
                ' a_mik of 24 at the next calculation.
                a_sbrmmik = value
            End Set
        End Property
        Public Property Satir_Islem_Birim_Fiyati() As Double
            Get
                Return a_sbrmfiy
            End Get
            Set(ByVal value As Double)
                ' This is the price per transaction unit. The base unit price is derived from it
                ' by dividing by the multiplier.
                a_sbrmfiy = value
            End Set
        End Property
        Public Property Satir_Ozel_Iletisim_Vergi_Orani() As Double
            Get
                Return a_oivy
            End Get
            Set(ByVal value As Double)
                a_oivy = value
            End Set
        End Property
        Public ReadOnly Property Satir_Ozel_Iletisim_Vergi_Tutari() As Double
            Get
                Return a_oivt
            End Get
        End Property
        Public Property Satir_Genel_İskonto_Orani() As Double
            Get
                Return a_gsisko
            End Get
            Set(ByVal value As Double)
                ' Genel_Iskonto_Hesapla overwrites this whenever the header holds a discount
                ' amount.
                a_gsisko = value
            End Set
        End Property
        Public Property Satir_Genel_İskonto_Tutari() As Double
            Get
                Return a_gsiskt
            End Get
            Set(ByVal value As Double)
                ' StokGC_Satir_Hesapla overwrites a_gsiskt on every run, so a value set here lasts
                ' only until the next calculation.
                a_gsiskt = value
            End Set
        End Property
        ''' <summary>
        ''' A non-zero value keeps the line out of the header totals. A value of 0 is stored as
        ''' NULL.
        ''' </summary>
        Public Property Satir_Bagli_Satir_Id() As Long
            Get
                Return a_refsira
            End Get
            Set(ByVal value As Long)
                a_refsira = value
            End Set
        End Property
        Public ReadOnly Property Satir_Sube_Id() As Long
            Get
                ' StokGC_Guncelle writes this branch when it updates or inserts the line, while
                ' StokGC_Ekle uses the header's branch.
                Return a_sube_id
            End Get
        End Property
        ''' <summary>
        ''' The line's amount with ÖTV, before VAT and discounts, to the cent: 240.5 reads 240.5.
        ''' </summary>
        Public ReadOnly Property Satir_Tutar_Toplamı() As Double
            Get
                Return x_stutar
            End Get
        End Property
        Public Property Satir_Asorti_Miktari() As Long
            Get
                Return a_asorti_mik
            End Get
            Set(ByVal value As Long)
                ' Assortment quantity and id are stored as given, with no default applied.
                a_asorti_mik = value
            End Set
        End Property
        Public Property Satir_Asorti_Id() As Long
            Get
                Return a_asorti_id
            End Get
            Set(ByVal value As Long)
                a_asorti_id = value
            End Set
        End Property
        ''' <summary>
        ''' Unlike the other text properties, the barcode is stored without truncation.
        ''' </summary>
        Public Property Satir_Barkod_Bilgisi() As String
            Get
                Return a_barkod
            End Get
            Set(ByVal value As String)
                ' The barcode is written on insert and on update exactly as set here.
                a_barkod = value
            End Set
        End Property
    End Class

#End Region

End Class
