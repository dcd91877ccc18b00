' Installs and removes SQL Server triggers on the active firm's tables, and runs a full
' synchronisation pass, all from the Ana form. Trig_Sipdet builds a trigger on the firm's
' 01_sipdet table that writes or timestamps a row in tbl_JetTrans_sipdet for each pair of a sube
' row and a changed row. The two button handlers first ask for confirmation through MKUTU. They
' then drop, or create through the Trig_* routines, the INSERT and UPDATE triggers for stok, cari,
' kasa, banka, depo, personel, sube and the user table. Every statement goes through
' eyazdll4.SQL_KOS_2005 on eyazdll4.B_SQL, and Senkron_Full calls the per-area sync routines in a
' fixed order.
Imports lannolix
Imports lannolix.eyazdll4

Partial Public Class Ana
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds and runs a script that replaces the sipdetINSUPD trigger on the firm's 01_sipdet
    ''' table. Table names are prefixed with eyazdll4.KUL.tfrm, so the trigger is tied to the firm
    ''' that is active when this runs.
    ''' </summary>
    Public Sub Trig_Sipdet()
        Dim Sorgu = String.Empty
        Sorgu += " DROP TRIGGER sipdetINSUPD " & vbNewLine
        ' CREATE TRIGGER must be the first statement in its batch, so the DROP is sent on its
        ' own first.
        eyazdll4.SQL_KOS_2005(eyazdll4.B_SQL, Sorgu, False)
        Sorgu = "  " & vbNewLine
        Sorgu += " CREATE TRIGGER sipdetINSUPD " & vbNewLine
        ' The firm prefix is joined with no separator, so the table name is the prefix immediately
        ' followed by 01_sipdet; the sube table below is named the same way.
        Sorgu += " ON " & eyazdll4.KUL.tfrm & "01_sipdet " & vbNewLine
        Sorgu += " AFTER INSERT, UPDATE  " & vbNewLine
        Sorgu += " AS  " & vbNewLine
        Sorgu += " BEGIN " & vbNewLine
        Sorgu += "  " & vbNewLine
        Sorgu += " DECLARE @Z INT = 1 " & vbNewLine
        Sorgu += " DECLARE @X INT  = 1  " & vbNewLine
        Sorgu += " DECLARE @REF_ID INT " & vbNewLine
        Sorgu += " DECLARE @REF_TUR INT " & vbNewLine
        Sorgu += " DECLARE @SUBE_ID INT  " & vbNewLine
        Sorgu += " DECLARE @MAXSUBE FLOAT " & vbNewLine
        Sorgu += " DECLARE @MAXKAY FLOAT " & vbNewLine
        Sorgu += "  " & vbNewLine
        Sorgu += " DECLARE @abc TABLE  " & vbNewLine
        Sorgu += " ( " & vbNewLine
        Sorgu += " satno int, a_id int , a_tur int " & vbNewLine
        Sorgu += " ) " & vbNewLine
        Sorgu += "  " & vbNewLine
        ' Rows from inserted and deleted are numbered separately from 1, so satno values repeat.
        ' An UPDATE of two rows gives @abc satno 1, 2 from inserted and 1, 2 again from deleted.
        Sorgu += " INSERT INTO @abc SELECT ROW_NUMBER() OVER(ORDER BY a_id) AS satno , a_id ,a_tur FROM inserted " & vbNewLine
        Sorgu += "  " & vbNewLine
        Sorgu += " INSERT INTO @abc SELECT ROW_NUMBER() OVER(ORDER BY a_id) AS satno , a_id , a_tur FROM deleted " & vbNewLine
        Sorgu += "  " & vbNewLine
        Sorgu += " DECLARE @SUBE TABLE " & vbNewLine
        Sorgu += " ( " & vbNewLine
        Sorgu += " satno int ,a_id int " & vbNewLine
        Sorgu += " ) " & vbNewLine
        Sorgu += "  " & vbNewLine
        Sorgu += " INSERT INTO @SUBE SELECT ROW_NUMBER() OVER (ORDER BY a_id) AS  satno ,a_id FROM " & eyazdll4.KUL.tfrm & "sube " & vbNewLine
        Sorgu += "  " & vbNewLine
        ' An assignment SELECT keeps the value from the last row returned. If the sube table is
        ' empty, @MAXSUBE stays NULL, @Z <= NULL is not true, and the trigger writes nothing.
        Sorgu += " SELECT @MAXSUBE = satno FROM @SUBE " & vbNewLine
        Sorgu += "  " & vbNewLine
        Sorgu += " WHILE @Z <=@MAXSUBE " & vbNewLine
        Sorgu += " " & vbTab & "BEGIN " & vbNewLine
        Sorgu += " " & vbTab & vbTab & "SELECT @SUBE_ID = a_id FROM @SUBE WHERE satno = @Z " & vbNewLine
        ' @X is reset for each sube row, so every sube row walks all of @abc. For example, 3 sube
        ' rows and 2 inserted rows give 6 checks.
        Sorgu += " " & vbTab & vbTab & "SET @X = 1 " & vbNewLine
        ' @MAXKAY also takes the satno of the last row returned. It is NULL when the statement
        ' touched no rows, and then the inner loop is skipped.
        Sorgu += " " & vbTab & vbTab & "SELECT @MAXKAY = satno FROM @abc " & vbNewLine
        Sorgu += "  " & vbNewLine
        Sorgu += " " & vbTab & vbTab & "WHILE @x <= @MAXKAY " & vbNewLine
        Sorgu += " " & vbTab & vbTab & vbTab & "BEGIN " & vbNewLine
        ' When satno is duplicated, as after an UPDATE, the variables end up holding the last
        ' matching row's a_id and a_tur.
        Sorgu += " " & vbTab & vbTab & vbTab & vbTab & "SELECT @REF_ID = a_id, @REF_TUR = a_tur FROM @abc WHERE satno = @X " & vbNewLine
        ' This is an upsert that keeps at most one tbl_JetTrans_sipdet row per a_ref_id, a_sube_id
        ' and a_ref_tur. An existing row only has a_tarih moved to the current time; a missing row
        ' is inserted with it.
        Sorgu += " " & vbTab & vbTab & vbTab & vbTab & "IF EXISTS(SELECT * FROM tbl_JetTrans_sipdet WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID AND a_ref_tur = @REF_TUR) " & vbNewLine
        Sorgu += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "BEGIN " & vbNewLine
        Sorgu += " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "UPDATE tbl_JetTrans_sipdet SET a_tarih = GETDATE() WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID AND a_ref_tur = @REF_TUR " & vbNewLine
        Sorgu += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "END " & vbNewLine
        Sorgu += " " & vbTab & vbTab & vbTab & vbTab & "ELSE " & vbNewLine
        Sorgu += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "BEGIN " & vbNewLine
        Sorgu += " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "INSERT INTO tbl_JetTrans_sipdet (a_ref_id,a_sube_id,a_ref_tur,a_tarih) VALUES (@REF_ID,@SUBE_ID,@REF_TUR,GETDATE()) " & vbNewLine
        Sorgu += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "END " & vbNewLine
        Sorgu += " " & vbTab & vbTab & vbTab & vbTab & "SET @X = @X + 1 " & vbNewLine
        Sorgu += " " & vbTab & vbTab & vbTab & "END " & vbNewLine
        Sorgu += " " & vbTab & vbTab & "SET @Z  = @Z + 1 " & vbNewLine
        Sorgu += " " & vbTab & "END " & vbNewLine
        Sorgu += " END " & vbNewLine
        ' The CREATE is sent as a second batch, with the same False argument used for the DROP.
        eyazdll4.SQL_KOS_2005(eyazdll4.B_SQL, Sorgu, False)
    End Sub
    Private Sub Tetik_Sil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tetik_Sil.Click
        Dim SORGU As String = ""
        ' Nothing is dropped when MKUTU returns XL_Hayir for this prompt.
        If MKUTU("SQL Triggers (Tablo Tetikleri ) Silinsin mi ?", "HE", "Uyarı") = XL_Hayir Then Exit Sub

        ' Trigger names combine the firm prefix with the table name, so only the active firm's
        ' triggers are targeted. Each DROP is sent as its own call.
        SORGU = "DROP TRIGGER [dbo].[TG_INSERT_" & eyazdll4.KUL.tfrm & "stok_JetTrans] "
        SQL_KOS_2005(eyazdll4.B_SQL, SORGU, False)

        SORGU = "DROP TRIGGER [dbo].[TG_UPDATE_" & eyazdll4.KUL.tfrm & "stok_JetTrans] "
        SQL_KOS_2005(eyazdll4.B_SQL, SORGU, False)

        SORGU = "DROP TRIGGER [dbo].[TG_INSERT_" & eyazdll4.KUL.tfrm & "cari_JetTrans] "
        SQL_KOS_2005(eyazdll4.B_SQL, SORGU, False)

        SORGU = "DROP TRIGGER [dbo].[TG_UPDATE_" & eyazdll4.KUL.tfrm & "cari_JetTrans] "
        SQL_KOS_2005(eyazdll4.B_SQL, SORGU, False)

        SORGU = "DROP TRIGGER [dbo].[TG_INSERT_" & eyazdll4.KUL.tfrm & "kasa_JetTrans] "
        SQL_KOS_2005(eyazdll4.B_SQL, SORGU, False)

        SORGU = "DROP TRIGGER [dbo].[TG_UPDATE_" & eyazdll4.KUL.tfrm & "kasa_JetTrans] "
        SQL_KOS_2005(eyazdll4.B_SQL, SORGU, False)

        SORGU = "DROP TRIGGER [dbo].[TG_INSERT_" & eyazdll4.KUL.tfrm & "banka_JetTrans] "
        SQL_KOS_2005(eyazdll4.B_SQL, SORGU, False)

        SORGU = "DROP TRIGGER [dbo].[TG_UPDATE_" & eyazdll4.KUL.tfrm & "banka_JetTrans] "
        SQL_KOS_2005(eyazdll4.B_SQL, SORGU, False)

        SORGU = "DROP TRIGGER [dbo].[TG_INSERT_" & eyazdll4.KUL.tfrm & "depo_JetTrans] "
        SQL_KOS_2005(eyazdll4.B_SQL, SORGU, False)

        SORGU = "DROP TRIGGER [dbo].[TG_UPDATE_" & eyazdll4.KUL.tfrm & "depo_JetTrans] "
        SQL_KOS_2005(eyazdll4.B_SQL, SORGU, False)

        SORGU = "DROP TRIGGER [dbo].[TG_INSERT_" & eyazdll4.KUL.tfrm & "personel_JetTrans] "
        SQL_KOS_2005(eyazdll4.B_SQL, SORGU, False)

        SORGU = "DROP TRIGGER [dbo].[TG_UPDATE_" & eyazdll4.KUL.tfrm & "personel_JetTrans] "
        SQL_KOS_2005(eyazdll4.B_SQL, SORGU, False)

        SORGU = "DROP TRIGGER [dbo].[TG_INSERT_" & eyazdll4.KUL.tfrm & "sube_JetTrans] "
        SQL_KOS_2005(eyazdll4.B_SQL, SORGU, False)

        SORGU = "DROP TRIGGER [dbo].[TG_UPDATE_" & eyazdll4.KUL.tfrm & "sube_JetTrans] "
        SQL_KOS_2005(eyazdll4.B_SQL, SORGU, False)

        ' The user table triggers carry no firm prefix, so they match whatever Trig_user creates
        ' for every firm.
        SORGU = "DROP TRIGGER [dbo].[TG_INSERT_tbl_user_JetTrans] "
        SQL_KOS_2005(eyazdll4.B_SQL, SORGU, False)

        SORGU = "DROP TRIGGER [dbo].[TG_UPDATE_tbl_user_JetTrans] "
        SQL_KOS_2005(eyazdll4.B_SQL, SORGU, False)

        ' The message is shown after all sixteen calls, without looking at what any of them
        ' returned.
        MKUTU("Tablo Tetikleri Silindi. ", "T", "Bilgi")

    End Sub

    ''' <summary>
    ''' Creation is skipped when the prompt returns XL_Hayir. Otherwise each table's trigger builder
    ''' runs with "UPDATE" and then "INSERT", matching the pairs the delete handler drops.
    ''' </summary>
    Private Sub Tetik_Olustur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tetik_Olustur.Click
        If MKUTU("SQL Triggers (Tablo Tetikleri ) Oluşturulsun mu ?", "HE", "Uyarı") = XL_Hayir Then Exit Sub
        Trig_Stok("UPDATE")
        Trig_Stok("INSERT")
        Trig_cari("UPDATE")
        Trig_cari("INSERT")
        Trig_kasa("UPDATE")
        Trig_kasa("INSERT")
        Trig_banka("UPDATE")
        Trig_banka("INSERT")
        Trig_depo("UPDATE")
        Trig_depo("INSERT")
        Trig_personel("UPDATE")
        Trig_personel("INSERT")
        Trig_sube("UPDATE")
        Trig_sube("INSERT")
        Trig_user("UPDATE")
        Trig_user("INSERT")

        MKUTU("Tablo Tetikleri Oluşturuldu ", "T", "Bilgi")

    End Sub

    ''' <summary>
    ''' Tur is passed unchanged to every routine. Stock and cari each run twice: first with
    ''' SubedenMerkeze, then with MerkezdenSubeye.
    ''' </summary>
    Public Sub Senkron_Full(ByVal Tur As Integer)


        ' Senkron_Sipmas and Senkron_SHOP run after the SubedenMerkeze passes for stock and cari,
        ' and the cari MerkezdenSubeye pass follows them.
        Senkron_Stok(Tur, AktarimTuru.SubedenMerkeze)
        Senkron_Sipmas(Tur)
        Senkron_Cari(Tur, AktarimTuru.SubedenMerkeze)
        Senkron_SHOP(Tur)
        Senkron_Cari(Tur, AktarimTuru.MerkezdenSubeye)


        ' The MerkezdenSubeye stock pass runs after all the cari work. Then kasa, banka, depo,
        ' personel, sube and user each get one call, with no direction argument.
        Senkron_Stok(Tur, AktarimTuru.MerkezdenSubeye)
        Senkron_Kasa(Tur)
        Senkron_Banka(Tur)
        Senkron_Depo(Tur)
        Senkron_Personel(Tur)
        Senkron_Sube(Tur)
        Senkron_User(Tur)

    End Sub

End Class
