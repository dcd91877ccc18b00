' Builds T-SQL CREATE TRIGGER scripts as strings and runs each one through SQL_KOS_2005 on B_SQL,
' so that inserts and updates on the KUL.tfrm-prefixed stok, cari and kasa tables are recorded in
' the matching prefixed JetTrans_ tables. Every generated trigger reads all rows of the prefixed
' sube table and, for each pair of affected record id and sube id, either refreshes a_tarih to the
' current time on an existing row or inserts a new row. Only the stok update trigger compares old
' and new values and skips rows whose listed columns are unchanged; the cari and kasa triggers log
' every affected row. The caller chooses the trigger kind through TUR, and KUL.tfrm must already
' hold the table prefix, because it is spliced straight into trigger and table names.
Imports System.Data.SqlClient
Imports System
Imports System.IO.Directory
Imports lannolix.eyazdll4
Imports System.Windows.Forms

Partial Public Class Ana
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Installs one trigger on the prefixed stok table. With TUR = "INSERT" it drops and recreates
	''' TG_INSERT_&lt;prefix&gt;stok_JetTrans; any other value goes to the Else branch, which always
	''' builds the AFTER UPDATE trigger whatever TUR holds.
	''' </summary>
	Public Sub Trig_Stok(ByVal TUR As String)
		Dim Kmt As String = ""
		If TUR = "INSERT" Then
			' Any trigger with this name is dropped first, because CREATE TRIGGER fails when the
			' name is already taken; the DROP's result isn't inspected before the CREATE is sent.
			Kmt = "DROP TRIGGER [dbo].[TG_" & TUR & "_" & KUL.tfrm & "stok_JetTrans] "
			SQL_KOS_2005(B_SQL, Kmt, False)
			' CREATE TRIGGER must be the first statement in its batch, which is why the DROP above
			' goes out as a separate SQL_KOS_2005 call and this text is sent on its own.
			Kmt = "CREATE TRIGGER [dbo].[TG_" & TUR & "_" & KUL.tfrm & "stok_JetTrans] " & vbNewLine
			Kmt = Kmt & "    ON  [dbo].[" & KUL.tfrm & "stok]" & vbNewLine
			Kmt = Kmt & "  AFTER " & TUR & vbNewLine
			Kmt = Kmt & "  AS " & vbNewLine
			Kmt = Kmt & "  BEGIN" & vbNewLine
			Kmt = Kmt & "" & vbNewLine
			Kmt = Kmt & "/* ------------------------------------------------------------- */" & vbNewLine
			Kmt = Kmt & "/* -Değişen Bilgilerin Loglanması------------------------------- */" & vbNewLine
			Kmt = Kmt & "/* ------------------------------------------------------------- */" & vbNewLine
			Kmt = Kmt & " DECLARE @Z int " & vbNewLine
			Kmt = Kmt & " DECLARE @X int " & vbNewLine
			Kmt = Kmt & " DECLARE @REF_ID INT" & vbNewLine
			Kmt = Kmt & " DECLARE @SUBE_ID INT" & vbNewLine
			Kmt = Kmt & " DECLARE @maxsube float" & vbNewLine
			Kmt = Kmt & " DECLARE @maxkay float" & vbNewLine
			Kmt = Kmt & " DECLARE @abc TABLE " & vbNewLine
			Kmt = Kmt & " (" & vbNewLine
			Kmt = Kmt & "    satno int, a_id int " & vbNewLine
			Kmt = Kmt & " )" & vbNewLine
			' inserted holds one row per new stok row; numbering them 1..n by a_id lets the WHILE
			' loop fetch them one at a time by satno. Example: new a_id values 40 and 17 become
			' satno 1 → 17 and satno 2 → 40.
			Kmt = Kmt & " INSERT INTO @abc SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM inserted " & vbNewLine
			Kmt = Kmt & " " & vbNewLine
			Kmt = Kmt & " DECLARE @sube TABLE " & vbNewLine
			Kmt = Kmt & " (" & vbNewLine
			Kmt = Kmt & "    satno int, a_id int " & vbNewLine
			Kmt = Kmt & " )" & vbNewLine
			' Every row of the prefixed sube table is listed with no filter, so each new stok row
			' is logged once for every branch, not only for a branch tied to the row.
			Kmt = Kmt & " INSERT INTO @sube SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM " & KUL.tfrm & "sube " & vbNewLine
			Kmt = Kmt & " " & vbNewLine
			Kmt = Kmt & " SET @Z = 1" & vbNewLine
			Kmt = Kmt & " " & vbNewLine
			Kmt = Kmt & " " & vbNewLine
			' A SELECT that assigns a variable from several rows leaves it holding the value from
			' the last row read, and that value bounds the branch loop. If sube is empty, @maxsube
			' stays NULL, @Z <= NULL is never true, and nothing is logged.
			Kmt = Kmt & " SELECT @maxsube = satno FROM @sube" & vbNewLine
			Kmt = Kmt & " " & vbNewLine
			Kmt = Kmt & " " & vbNewLine
			' The outer loop walks branches and the inner loop walks new rows, so the work is
			' branches × rows upserts. Example: 2 branches and 3 new stok rows give 6 checks
			' against JetTrans_stok.
			Kmt = Kmt & " WHILE  @Z <= @maxsube" & vbNewLine
			Kmt = Kmt & " BEGIN" & vbNewLine
			Kmt = Kmt & " SELECT @SUBE_ID = a_id FROM @sube WHERE satno = @Z" & vbNewLine
			' @X has to start again at 1 for each branch. Without the reset, @X would already be
			' past @maxkay after the first branch, and later branches would get no entries.
			Kmt = Kmt & " SET @X = 1" & vbNewLine
			Kmt = Kmt & " " & vbNewLine
			Kmt = Kmt & " " & vbNewLine
			' This is re-read on every branch pass but gives the same value each time, because
			' @abc does not change inside the trigger. An empty inserted set leaves it NULL, so
			' the inner loop is skipped.
			Kmt = Kmt & " SELECT @maxkay = satno FROM @abc" & vbNewLine
			Kmt = Kmt & " " & vbNewLine
			Kmt = Kmt & " " & vbNewLine
			Kmt = Kmt & " WHILE  @X <= @maxkay" & vbNewLine
			Kmt = Kmt & " BEGIN" & vbNewLine
			Kmt = Kmt & "   SELECT @REF_ID = a_id FROM @abc WHERE satno = @X" & vbNewLine
			' The key is the pair (a_ref_id, a_sube_id). If the pair already exists, only its
			' a_tarih is refreshed below; if not, a new row is inserted, so the same pair is not
			' added a second time.
			Kmt = Kmt & "    IF EXISTS(SELECT *  FROM  " & KUL.tfrm & "JetTrans_stok  WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID )" & vbNewLine
			Kmt = Kmt & "    BEGIN" & vbNewLine
			Kmt = Kmt & "    UPDATE " & KUL.tfrm & "JetTrans_stok SET a_tarih = getdate() WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID  " & vbNewLine
			Kmt = Kmt & "    END" & vbNewLine
			Kmt = Kmt & "    ELSE" & vbNewLine
			Kmt = Kmt & "    BEGIN" & vbNewLine
			Kmt = Kmt & "    INSERT INTO  " & KUL.tfrm & "JetTrans_stok (a_ref_id, a_sube_id, a_tarih) VALUES ( @REF_ID ,  @SUBE_ID ,getdate()) " & vbNewLine
			Kmt = Kmt & "    END" & vbNewLine
			Kmt = Kmt & "   " & vbNewLine
			Kmt = Kmt & "   SET @X = @X + 1" & vbNewLine
			Kmt = Kmt & " " & vbNewLine
			Kmt = Kmt & " END" & vbNewLine
			Kmt = Kmt & "   " & vbNewLine
			Kmt = Kmt & "   SET @Z = @Z + 1" & vbNewLine
			Kmt = Kmt & " " & vbNewLine
			Kmt = Kmt & " END" & vbNewLine

			If TUR = "UPDATE" Then
				Kmt = Kmt & "  END" & vbNewLine
			End If

			Kmt = Kmt & "/* ------------------------------------------------------------- */" & vbNewLine
			Kmt = Kmt & "/* ------------------------------------------------------------- */" & vbNewLine


			' Closes the BEGIN opened after AS. The comment blocks written into the script above
			' only separate sections inside the trigger text.
			Kmt = Kmt & "  END" & vbNewLine
			' Sends the complete CREATE TRIGGER script as one batch.
			SQL_KOS_2005(B_SQL, Kmt, False)
		Else
			' Reached for every TUR except "INSERT". The trigger name and the AFTER UPDATE clause
			' are fixed text here, and this branch issues no DROP before the CREATE.
			Kmt = ""
			Kmt = Kmt & " CREATE TRIGGER [dbo].[TG_UPDATE_" & KUL.tfrm & "stok_JetTrans]" & vbNewLine
			Kmt = Kmt & "     ON  [dbo].[" & KUL.tfrm & "stok]" & vbNewLine
			Kmt = Kmt & "   AFTER UPDATE" & vbNewLine
			Kmt = Kmt & "   AS " & vbNewLine
			Kmt = Kmt & "   BEGIN" & vbNewLine
			Kmt = Kmt & " " & vbTab & "/* ------------------------------------------------------------- */" & vbNewLine
			Kmt = Kmt & " " & vbTab & "/* -Değişen Bilgilerin Loglanması------------------------------- */" & vbNewLine
			Kmt = Kmt & " " & vbTab & "/* ------------------------------------------------------------- */" & vbNewLine
			Kmt = Kmt & " " & vbTab & " DECLARE @Z int " & vbNewLine
			Kmt = Kmt & " " & vbTab & " DECLARE @X int " & vbNewLine
			Kmt = Kmt & " " & vbTab & " DECLARE @REF_ID INT" & vbNewLine
			Kmt = Kmt & " " & vbTab & " DECLARE @SUBE_ID INT" & vbNewLine
			Kmt = Kmt & " " & vbTab & " DECLARE @maxsube float" & vbNewLine
			Kmt = Kmt & " " & vbTab & " DECLARE @maxkay float" & vbNewLine
			' Ea_ variables hold one row's values from before the update (taken from DELETED), and
			' Ya_ variables hold its values from after (taken from inserted). There is one pair
			' for each compared column, from a_afiyat through a_adi.
			Kmt = Kmt & " " & vbTab & " Declare @Ea_afiyat  FLOAT" & vbNewLine
			Kmt = Kmt & "      declare @Ea_sfiyat  FLOAT" & vbNewLine
			Kmt = Kmt & "      declare @Ea_ofiyat1  FLOAT" & vbNewLine
			Kmt = Kmt & "      declare @Ea_ofiyat2  FLOAT" & vbNewLine
			Kmt = Kmt & "      declare @Ea_ofiyat3  FLOAT" & vbNewLine
			Kmt = Kmt & "      declare @Ea_ofiyat4  FLOAT" & vbNewLine
			Kmt = Kmt & "      declare @Ea_ofiyat5  FLOAT" & vbNewLine
			Kmt = Kmt & "      declare @Ea_ofiyat6  FLOAT" & vbNewLine
			Kmt = Kmt & "      declare @Ea_intpfiyat  FLOAT" & vbNewLine
			Kmt = Kmt & "      declare @Ea_intvfiyat  FLOAT" & vbNewLine
			Kmt = Kmt & "      declare @Ea_1brmfiy  FLOAT  " & vbNewLine
			Kmt = Kmt & "      declare @Ea_2brmfiy  FLOAT  " & vbNewLine
			Kmt = Kmt & "      declare @Ea_kalan  FLOAT    " & vbNewLine
			Kmt = Kmt & " " & vbTab & " declare @Ea_adi  nvarchar(max) " & vbNewLine
			Kmt = Kmt & "      declare @Ya_afiyat  FLOAT   " & vbNewLine
			Kmt = Kmt & "      declare @Ya_sfiyat  FLOAT   " & vbNewLine
			Kmt = Kmt & "      declare @Ya_ofiyat1  FLOAT  " & vbNewLine
			Kmt = Kmt & "      declare @Ya_ofiyat2  FLOAT  " & vbNewLine
			Kmt = Kmt & "      declare @Ya_ofiyat3  FLOAT  " & vbNewLine
			Kmt = Kmt & "      declare @Ya_ofiyat4  FLOAT  " & vbNewLine
			Kmt = Kmt & "      declare @Ya_ofiyat5  FLOAT  " & vbNewLine
			Kmt = Kmt & "      declare @Ya_ofiyat6  FLOAT  " & vbNewLine
			Kmt = Kmt & "      declare @Ya_intpfiyat  FLOAT" & vbNewLine
			Kmt = Kmt & "      declare @Ya_intvfiyat  FLOAT" & vbNewLine
			Kmt = Kmt & "      declare @Ya_1brmfiy  FLOAT  " & vbNewLine
			Kmt = Kmt & "      declare @Ya_2brmfiy  FLOAT  " & vbNewLine
			Kmt = Kmt & " " & vbTab & "  declare @Ya_kalan  FLOAT      " & vbNewLine
			Kmt = Kmt & " " & vbTab & "  declare @Ya_adi  nvarchar(max)" & vbNewLine
			Kmt = Kmt & "      declare @durum as int" & vbNewLine
			' @abc keeps the pre-update copy of each updated row, and @abc2 below keeps the
			' post-update copy. Both carry the same compared columns under Ea_/Ya_ aliases.
			Kmt = Kmt & "      DECLARE @abc TABLE " & vbNewLine
			Kmt = Kmt & "  (" & vbNewLine
			Kmt = Kmt & "     satno int, a_id int " & vbNewLine
			Kmt = Kmt & " " & vbTab & ",Ea_afiyat  FLOAT" & vbNewLine
			Kmt = Kmt & "     ,Ea_sfiyat  FLOAT" & vbNewLine
			Kmt = Kmt & "     ,Ea_ofiyat1  FLOAT" & vbNewLine
			Kmt = Kmt & "     ,Ea_ofiyat2  FLOAT" & vbNewLine
			Kmt = Kmt & "     ,Ea_ofiyat3  FLOAT" & vbNewLine
			Kmt = Kmt & "     ,Ea_ofiyat4  FLOAT" & vbNewLine
			Kmt = Kmt & "     ,Ea_ofiyat5  FLOAT" & vbNewLine
			Kmt = Kmt & "     ,Ea_ofiyat6  FLOAT" & vbNewLine
			Kmt = Kmt & "     ,Ea_intpfiyat  FLOAT" & vbNewLine
			Kmt = Kmt & "     ,Ea_intvfiyat  FLOAT" & vbNewLine
			Kmt = Kmt & "     ,Ea_1brmfiy  FLOAT  " & vbNewLine
			Kmt = Kmt & "     ,Ea_2brmfiy  FLOAT  " & vbNewLine
			Kmt = Kmt & " " & vbTab & ",Ea_kalan  FLOAT       " & vbNewLine
			Kmt = Kmt & " " & vbTab & ", Ea_adi  nvarchar(max)" & vbNewLine
			Kmt = Kmt & "  )" & vbNewLine
			Kmt = Kmt & "      DECLARE @abc2 TABLE " & vbNewLine
			Kmt = Kmt & "  (" & vbNewLine
			Kmt = Kmt & "     satno int, a_id int " & vbNewLine
			Kmt = Kmt & " " & vbTab & ",Ya_afiyat  FLOAT" & vbNewLine
			Kmt = Kmt & "     ,Ya_sfiyat  FLOAT" & vbNewLine
			Kmt = Kmt & "     ,Ya_ofiyat1  FLOAT" & vbNewLine
			Kmt = Kmt & "     ,Ya_ofiyat2  FLOAT" & vbNewLine
			Kmt = Kmt & "     ,Ya_ofiyat3  FLOAT" & vbNewLine
			Kmt = Kmt & "     ,Ya_ofiyat4  FLOAT" & vbNewLine
			Kmt = Kmt & "     ,Ya_ofiyat5  FLOAT" & vbNewLine
			Kmt = Kmt & "     ,Ya_ofiyat6  FLOAT" & vbNewLine
			Kmt = Kmt & "     ,Ya_intpfiyat  FLOAT" & vbNewLine
			Kmt = Kmt & "     ,Ya_intvfiyat  FLOAT" & vbNewLine
			Kmt = Kmt & "     ,Ya_1brmfiy  FLOAT  " & vbNewLine
			Kmt = Kmt & "     ,Ya_2brmfiy  FLOAT  " & vbNewLine
			Kmt = Kmt & " " & vbTab & ",Ya_kalan  FLOAT       " & vbNewLine
			Kmt = Kmt & " " & vbTab & ", Ya_adi  nvarchar(max)" & vbNewLine
			Kmt = Kmt & "  )" & vbNewLine
			' Both copies are numbered by a_id. satno N in @abc and in @abc2 therefore refers to
			' the same stok row only when the update leaves a_id unchanged; a changed a_id can
			' shift the numbering and pair different rows.
			Kmt = Kmt & " " & vbTab & " INSERT INTO @abc SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno , a_id  " & vbNewLine
			Kmt = Kmt & " " & vbTab & ",a_afiyat    as Ea_afiyat  " & vbNewLine
			Kmt = Kmt & "     ,a_sfiyat    as Ea_sfiyat  " & vbNewLine
			Kmt = Kmt & "     ,a_ofiyat1   as Ea_ofiyat1 " & vbNewLine
			Kmt = Kmt & "     ,a_ofiyat2   as Ea_ofiyat2 " & vbNewLine
			Kmt = Kmt & "     ,a_ofiyat3   as Ea_ofiyat3 " & vbNewLine
			Kmt = Kmt & "     ,a_ofiyat4   as Ea_ofiyat4 " & vbNewLine
			Kmt = Kmt & "     ,a_ofiyat5   as Ea_ofiyat5 " & vbNewLine
			Kmt = Kmt & "     ,a_ofiyat6   as Ea_ofiyat6 " & vbNewLine
			Kmt = Kmt & "     ,a_intpfiyat as Ea_intpfiyat " & vbNewLine
			Kmt = Kmt & "     ,a_intvfiyat as Ea_intvfiyat " & vbNewLine
			Kmt = Kmt & "     ,a_1brmfiy   as Ea_1brmfiy   " & vbNewLine
			Kmt = Kmt & "     ,a_2brmfiy   as Ea_2brmfiy   " & vbNewLine
			Kmt = Kmt & " ,a_kalan   as Ea_kalan " & vbTab & vbNewLine
			Kmt = Kmt & " ,a_adi   as Ea_adi " & vbTab & vbNewLine
			Kmt = Kmt & " " & vbTab & "FROM DELETED " & vbNewLine
			' Post-update values come from inserted, numbered the same way as the DELETED copy, so
			' that one satno can read both versions of a row.
			Kmt = Kmt & " " & vbTab & " INSERT INTO @abc2 SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno , a_id  " & vbNewLine
			Kmt = Kmt & " " & vbTab & ",a_afiyat    as Ya_afiyat  " & vbNewLine
			Kmt = Kmt & "     ,a_sfiyat    as Ya_sfiyat  " & vbNewLine
			Kmt = Kmt & "     ,a_ofiyat1   as Ya_ofiyat1  " & vbNewLine
			Kmt = Kmt & "     ,a_ofiyat2   as Ya_ofiyat2  " & vbNewLine
			Kmt = Kmt & "     ,a_ofiyat3   as Ya_ofiyat3  " & vbNewLine
			Kmt = Kmt & "     ,a_ofiyat4   as Ya_ofiyat4  " & vbNewLine
			Kmt = Kmt & "     ,a_ofiyat5   as Ya_ofiyat5  " & vbNewLine
			Kmt = Kmt & "     ,a_ofiyat6   as Ya_ofiyat6  " & vbNewLine
			Kmt = Kmt & "     ,a_intpfiyat as Ya_intpfiyat  " & vbNewLine
			Kmt = Kmt & "     ,a_intvfiyat as Ya_intvfiyat  " & vbNewLine
			Kmt = Kmt & "     ,a_1brmfiy   as Ya_1brmfiy  " & vbNewLine
			Kmt = Kmt & "     ,a_2brmfiy   as Ya_2brmfiy  " & vbNewLine
			Kmt = Kmt & " ,a_kalan   as Ya_kalan" & vbTab & vbNewLine
			Kmt = Kmt & " " & vbTab & ",a_adi   as Ya_adi" & vbNewLine
			Kmt = Kmt & " " & vbTab & "FROM   inserted " & vbNewLine
			Kmt = Kmt & " " & vbTab & " DECLARE @sube TABLE " & vbNewLine
			Kmt = Kmt & "  (" & vbNewLine
			Kmt = Kmt & "     satno int, a_id int " & vbNewLine
			Kmt = Kmt & "  )" & vbNewLine
			' The same full branch list as in the insert trigger. A row that changed gets an entry
			' for every branch.
			Kmt = Kmt & " " & vbTab & " INSERT INTO @sube SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM " & KUL.tfrm & "sube " & vbNewLine
			' Unlike the insert trigger, the outer loop here walks updated rows and the branch
			' loop is nested inside it. Branches are visited only for rows found to differ.
			Kmt = Kmt & "      SET @X = 1" & vbNewLine
			Kmt = Kmt & " " & vbTab & " SET @Z = 1" & vbNewLine
			' Same bound rule as in the insert trigger. With no sube rows, @maxsube is NULL and
			' the inner branch loop never runs even when a change is found.
			Kmt = Kmt & " " & vbTab & " SELECT @maxsube = satno FROM @sube" & vbNewLine
			' @maxkay comes from the DELETED copy. An UPDATE that touches zero rows still fires
			' the trigger, but leaves @maxkay NULL, so the row loop does not execute.
			Kmt = Kmt & " " & vbTab & " SELECT @maxkay = satno FROM @abc" & vbNewLine
			Kmt = Kmt & " " & vbTab & " WHILE  @X <= @maxkay" & vbNewLine
			Kmt = Kmt & " " & vbTab & vbTab & "BEGIN" & vbNewLine
			' Each value is fetched with its own SELECT filtered on the same satno. Since satno
			' values are unique within @abc, each SELECT matches at most one row.
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & "SELECT @REF_ID = a_id FROM @abc WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ea_afiyat  = Ea_afiyat from  @abc WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ea_sfiyat  = Ea_sfiyat from  @abc WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ea_ofiyat1 = Ea_ofiyat1 from  @abc WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ea_ofiyat2 = Ea_ofiyat2 from  @abc WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ea_ofiyat3 = Ea_ofiyat3 from  @abc WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ea_ofiyat4 = Ea_ofiyat4 from  @abc WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ea_ofiyat5 = Ea_ofiyat5 from  @abc WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ea_ofiyat6 = Ea_ofiyat6 from  @abc WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ea_intpfiyat = Ea_intpfiyat from  @abc WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ea_intvfiyat = Ea_intvfiyat from  @abc WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ea_1brmfiy = Ea_1brmfiy from  @abc WHERE satno = @X    " & vbNewLine
			Kmt = Kmt & "             select @Ea_2brmfiy = Ea_2brmfiy from  @abc WHERE satno = @X    " & vbNewLine
			Kmt = Kmt & "             select @Ea_kalan = Ea_kalan from  @abc WHERE satno = @X        " & vbNewLine
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & "select @Ea_adi = Ea_adi from  @abc WHERE satno = @X               " & vbNewLine
			Kmt = Kmt & "             /*Güncelleme Sonrası Yeni Veriler */ " & vbNewLine
			' These reads take the post-update values for the same satno from @abc2, paired with
			' the pre-update values read just above.
			Kmt = Kmt & "             select @Ya_afiyat  = Ya_afiyat from  @abc2 WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ya_sfiyat  = Ya_sfiyat from  @abc2 WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ya_ofiyat1 = Ya_ofiyat1 from  @abc2 WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ya_ofiyat2 = Ya_ofiyat2 from  @abc2 WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ya_ofiyat3 = Ya_ofiyat3 from  @abc2 WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ya_ofiyat4 = Ya_ofiyat4 from  @abc2 WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ya_ofiyat5 = Ya_ofiyat5 from  @abc2 WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ya_ofiyat6 = Ya_ofiyat6 from  @abc2 WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ya_intpfiyat = Ya_intpfiyat from  @abc2 WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ya_intvfiyat = Ya_intvfiyat from  @abc2 WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ya_1brmfiy = Ya_1brmfiy from  @abc2 WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ya_2brmfiy = Ya_2brmfiy from  @abc2 WHERE satno = @X" & vbNewLine
			Kmt = Kmt & "             select @Ya_kalan = Ya_kalan from  @abc2 WHERE satno = @X    " & vbNewLine
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & "select @Ya_adi = Ya_adi from  @abc2 WHERE satno = @X           " & vbNewLine
			' @durum is cleared for every row, so a difference found in an earlier row cannot make
			' an unchanged row get logged.
			Kmt = Kmt & "             SET @durum  =0" & vbNewLine
			Kmt = Kmt & "              /* Değişen Fiyat Bilgisini Bul */" & vbNewLine
			' The ELSE IF chain stops at the first differing column, because any one difference is
			' enough. Example: a_sfiyat going from 10 to 12 with every other column equal sets
			' @durum = 1 at the second test. Under ANSI_NULLS ON, a comparison with NULL on either
			' side is not true, so a column that changes to or from NULL does not set @durum by
			' itself.
			Kmt = Kmt & "             IF (@Ea_afiyat<>@Ya_afiyat) BEGIN   select @durum = 1   END" & vbNewLine
			Kmt = Kmt & "             ELSE IF (@Ea_sfiyat<>@Ya_sfiyat) BEGIN   select @durum = 1   END" & vbNewLine
			Kmt = Kmt & "             ELSE IF (@Ea_ofiyat1<>@Ya_ofiyat1) BEGIN   select @durum = 1   END" & vbNewLine
			Kmt = Kmt & "             ELSE IF (@Ea_ofiyat2<>@Ya_ofiyat2) BEGIN   select @durum = 1   END" & vbNewLine
			Kmt = Kmt & "             ELSE IF (@Ea_ofiyat3<>@Ya_ofiyat3) BEGIN   select @durum = 1   END" & vbNewLine
			Kmt = Kmt & "             ELSE IF (@Ea_ofiyat4<>@Ya_ofiyat4) BEGIN   select @durum = 1   END" & vbNewLine
			Kmt = Kmt & "             ELSE IF (@Ea_ofiyat5<>@Ya_ofiyat5) BEGIN   select @durum = 1   END" & vbNewLine
			Kmt = Kmt & "             ELSE IF (@Ea_ofiyat6<>@Ya_ofiyat6) BEGIN   select @durum = 1   END" & vbNewLine
			Kmt = Kmt & "             ELSE IF (@Ea_intpfiyat<>@Ya_intpfiyat) BEGIN   select @durum = 1   END" & vbNewLine
			Kmt = Kmt & "             ELSE IF (@Ea_intvfiyat<>@Ya_intvfiyat) BEGIN   select @durum = 1   END" & vbNewLine
			Kmt = Kmt & "             ELSE IF (@Ea_1brmfiy<>@Ya_1brmfiy) BEGIN   select @durum = 1   END    " & vbNewLine
			Kmt = Kmt & "             ELSE IF (@Ea_2brmfiy<>@Ya_2brmfiy) BEGIN   select @durum = 1   END    " & vbNewLine
			Kmt = Kmt & "             ELSE IF (@Ea_kalan<>@Ya_kalan) BEGIN   select @durum = 1   END        " & vbNewLine
			' a_adi is the last column checked. An update that changes only columns outside this
			' list leaves @durum at 0, and no JetTrans_stok entry is written for that row.
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & "ELSE IF (@Ea_adi<>@Ya_adi) BEGIN   select @durum = 1   END               " & vbNewLine
			' Only changed rows reach the branch loop, which uses the same refresh-or-insert rule
			' on (a_ref_id, a_sube_id) as the insert trigger.
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & "IF (@durum = 1) " & vbNewLine
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & vbTab & "BEGIN " & vbNewLine
			' @Z is reset before each changed row's branch pass. Without it, @Z would stay past
			' @maxsube after the first changed row, and later changed rows would be logged
			' nowhere.
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & vbTab & vbTab & "SET @Z = 1" & vbNewLine
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & vbTab & vbTab & "WHILE  @Z <= @maxsube" & vbNewLine
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & vbTab & vbTab & "BEGIN" & vbNewLine
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "SELECT @SUBE_ID = a_id FROM @sube WHERE satno = @Z" & vbNewLine
			' Here @REF_ID is the a_id taken from the DELETED copy, which is the row's id as it
			' was before the update.
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & vbTab & vbTab & "    IF EXISTS(SELECT *  FROM  " & KUL.tfrm & "JetTrans_stok  WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID )" & vbNewLine
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "BEGIN" & vbNewLine
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "UPDATE " & KUL.tfrm & "JetTrans_stok SET a_tarih = getdate() WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID  " & vbNewLine
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "END" & vbNewLine
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "ELSE" & vbNewLine
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "BEGIN" & vbNewLine
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "INSERT INTO  " & KUL.tfrm & "JetTrans_stok (a_ref_id, a_sube_id, a_tarih) VALUES ( @REF_ID ,  @SUBE_ID ,getdate()) " & vbNewLine
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "END" & vbNewLine
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "SET @Z = @Z + 1" & vbNewLine
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & vbTab & vbTab & "END" & vbNewLine
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & vbTab & "END " & vbNewLine
			' @X moves forward whether or not the row differed, so unchanged rows are passed over
			' with no writes.
			Kmt = Kmt & " " & vbTab & vbTab & vbTab & "SET @X = @X + 1" & vbNewLine
			Kmt = Kmt & " " & vbTab & vbTab & "END" & vbNewLine
			Kmt = Kmt & " END "
			' Sends the AFTER UPDATE trigger script as one batch.
			SQL_KOS_2005(B_SQL, Kmt, False)
		End If

	End Sub
	''' <summary>
	''' Drops and recreates TG_&lt;TUR&gt;_&lt;prefix&gt;cari_JetTrans. TUR is inserted verbatim
	''' into both the trigger name and the AFTER clause, so it must be a trigger event keyword, and
	''' the name changes with it (for example TG_INSERT_… versus TG_UPDATE_…).
	''' </summary>
	Public Sub Trig_cari(ByVal TUR As String)
		Dim Kmt As String = ""
		' The old trigger of the same name is removed first so that the CREATE below does not
		' collide with it. The CREATE is sent in a separate call because it must start its own
		' batch.
		Kmt = "DROP TRIGGER [dbo].[TG_" & TUR & "_" & KUL.tfrm & "cari_JetTrans] "
		SQL_KOS_2005(B_SQL, Kmt, False)
		Kmt = "CREATE TRIGGER [dbo].[TG_" & TUR & "_" & KUL.tfrm & "cari_JetTrans] " & vbNewLine
		Kmt = Kmt & "    ON  [dbo].[" & KUL.tfrm & "cari]" & vbNewLine
		Kmt = Kmt & "  AFTER " & TUR & vbNewLine
		Kmt = Kmt & "  AS " & vbNewLine
		Kmt = Kmt & "  BEGIN" & vbNewLine
		Kmt = Kmt & "" & vbNewLine
		Kmt = Kmt & "/* ------------------------------------------------------------- */" & vbNewLine
		Kmt = Kmt & "/* -Değişen Bilgilerin Loglanması------------------------------- */" & vbNewLine
		Kmt = Kmt & "/* ------------------------------------------------------------- */" & vbNewLine
		Kmt = Kmt & " DECLARE @Z int " & vbNewLine
		Kmt = Kmt & " DECLARE @X int " & vbNewLine
		Kmt = Kmt & " DECLARE @REF_ID INT" & vbNewLine
		Kmt = Kmt & " DECLARE @SUBE_ID INT" & vbNewLine
		Kmt = Kmt & " DECLARE @maxsube float" & vbNewLine
		Kmt = Kmt & " DECLARE @maxkay float" & vbNewLine
		Kmt = Kmt & " DECLARE @abc TABLE " & vbNewLine
		Kmt = Kmt & " (" & vbNewLine
		Kmt = Kmt & "    satno int, a_id int " & vbNewLine
		Kmt = Kmt & " )" & vbNewLine
		' For "INSERT", the ids come from inserted, numbered 1..n by a_id so the loop can fetch
		' them by satno.
		If TUR = "INSERT" Then
			Kmt = Kmt & " INSERT INTO @abc SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM inserted " & vbNewLine
		End If
		' For "UPDATE", the ids come from DELETED, meaning the ids the rows had before the update.
		' Any other TUR fills neither set, which leaves @abc empty, @maxkay NULL and the trigger
		' writing nothing.
		If TUR = "UPDATE" Then
			Kmt = Kmt & " INSERT INTO @abc SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM DELETED " & vbNewLine
		End If
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " DECLARE @sube TABLE " & vbNewLine
		Kmt = Kmt & " (" & vbNewLine
		Kmt = Kmt & "    satno int, a_id int " & vbNewLine
		Kmt = Kmt & " )" & vbNewLine
		' All rows of the prefixed sube table, numbered for the outer loop. Each affected cari row
		' gets one entry per branch.
		Kmt = Kmt & " INSERT INTO @sube SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM " & KUL.tfrm & "sube " & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " SET @Z = 1" & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " SELECT @maxsube = satno FROM @sube" & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		' The nesting is branches outside and affected rows inside, as in the stok insert trigger.
		' Example: 3 branches and 2 updated cari rows give 6 upserts.
		Kmt = Kmt & " WHILE  @Z <= @maxsube" & vbNewLine
		Kmt = Kmt & " BEGIN" & vbNewLine
		Kmt = Kmt & " SELECT @SUBE_ID = a_id FROM @sube WHERE satno = @Z" & vbNewLine
		' The reset per branch is needed for the same reason as in Trig_Stok. Otherwise only the
		' first branch would receive entries.
		Kmt = Kmt & " SET @X = 1" & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " SELECT @maxkay = satno FROM @abc" & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " WHILE  @X <= @maxkay" & vbNewLine
		Kmt = Kmt & " BEGIN" & vbNewLine
		Kmt = Kmt & "   SELECT @REF_ID = a_id FROM @abc WHERE satno = @X" & vbNewLine
		' No columns are compared here. Every row touched by the statement is logged for every
		' branch, even when an UPDATE leaves all values as they were.
		Kmt = Kmt & "    IF EXISTS(SELECT *  FROM  " & KUL.tfrm & "JetTrans_cari  WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID )" & vbNewLine
		Kmt = Kmt & "    BEGIN" & vbNewLine
		' An existing (a_ref_id, a_sube_id) entry only gets its a_tarih moved to the current time,
		' so repeated updates of one cari row keep a single entry per branch.
		Kmt = Kmt & "    UPDATE " & KUL.tfrm & "JetTrans_cari SET a_tarih = getdate() WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID  " & vbNewLine
		Kmt = Kmt & "    END" & vbNewLine
		Kmt = Kmt & "    ELSE" & vbNewLine
		Kmt = Kmt & "    BEGIN" & vbNewLine
		Kmt = Kmt & "    INSERT INTO  " & KUL.tfrm & "JetTrans_cari (a_ref_id, a_sube_id, a_tarih) VALUES ( @REF_ID ,  @SUBE_ID ,getdate()) " & vbNewLine
		Kmt = Kmt & "    END" & vbNewLine
		Kmt = Kmt & "   " & vbNewLine
		Kmt = Kmt & "   SET @X = @X + 1" & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " END" & vbNewLine
		Kmt = Kmt & "   " & vbNewLine
		Kmt = Kmt & "   SET @Z = @Z + 1" & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " END" & vbNewLine
		Kmt = Kmt & "/* ------------------------------------------------------------- */" & vbNewLine
		Kmt = Kmt & "/* ------------------------------------------------------------- */" & vbNewLine


		Kmt = Kmt & "  END" & vbNewLine
		' Sends the CREATE TRIGGER script for cari as its own batch.
		SQL_KOS_2005(B_SQL, Kmt, False)

	End Sub
	''' <summary>
	''' Same structure as Trig_cari, but aimed at the prefixed kasa table and JetTrans_kasa. TUR
	''' again sets both the trigger name and the event after AFTER.
	''' </summary>
	Public Sub Trig_kasa(ByVal TUR As String)
		Dim Kmt As String = ""
		' The old kasa trigger of this name is dropped before recreation, and its result is not
		' checked before the CREATE is sent.
		Kmt = "DROP TRIGGER [dbo].[TG_" & TUR & "_" & KUL.tfrm & "kasa_JetTrans] "
		SQL_KOS_2005(B_SQL, Kmt, False)
		Kmt = "CREATE TRIGGER [dbo].[TG_" & TUR & "_" & KUL.tfrm & "kasa_JetTrans] " & vbNewLine
		Kmt = Kmt & "    ON  [dbo].[" & KUL.tfrm & "kasa]" & vbNewLine
		Kmt = Kmt & "  AFTER " & TUR & vbNewLine
		Kmt = Kmt & "  AS " & vbNewLine
		Kmt = Kmt & "  BEGIN" & vbNewLine
		Kmt = Kmt & "" & vbNewLine
		Kmt = Kmt & "/* ------------------------------------------------------------- */" & vbNewLine
		Kmt = Kmt & "/* -Değişen Bilgilerin Loglanması------------------------------- */" & vbNewLine
		Kmt = Kmt & "/* ------------------------------------------------------------- */" & vbNewLine
		Kmt = Kmt & " DECLARE @Z int " & vbNewLine
		Kmt = Kmt & " DECLARE @X int " & vbNewLine
		Kmt = Kmt & " DECLARE @REF_ID INT" & vbNewLine
		Kmt = Kmt & " DECLARE @SUBE_ID INT" & vbNewLine
		Kmt = Kmt & " DECLARE @maxsube float" & vbNewLine
		Kmt = Kmt & " DECLARE @maxkay float" & vbNewLine
		Kmt = Kmt & " DECLARE @abc TABLE " & vbNewLine
		Kmt = Kmt & " (" & vbNewLine
		Kmt = Kmt & "    satno int, a_id int " & vbNewLine
		Kmt = Kmt & " )" & vbNewLine
		' "INSERT" takes the affected ids from inserted.
		If TUR = "INSERT" Then
			Kmt = Kmt & " INSERT INTO @abc SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM inserted " & vbNewLine
		End If
		' "UPDATE" takes the ids from DELETED, their pre-update values. Any other TUR leaves @abc
		' empty, so the resulting trigger logs nothing.
		If TUR = "UPDATE" Then
			Kmt = Kmt & " INSERT INTO @abc SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM DELETED " & vbNewLine
		End If
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " DECLARE @sube TABLE " & vbNewLine
		Kmt = Kmt & " (" & vbNewLine
		Kmt = Kmt & "    satno int, a_id int " & vbNewLine
		Kmt = Kmt & " )" & vbNewLine
		Kmt = Kmt & " INSERT INTO @sube SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM " & KUL.tfrm & "sube " & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " SET @Z = 1" & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " SELECT @maxsube = satno FROM @sube" & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		' Outer loop over branches. An empty sube table leaves @maxsube NULL and skips all
		' logging.
		Kmt = Kmt & " WHILE  @Z <= @maxsube" & vbNewLine
		Kmt = Kmt & " BEGIN" & vbNewLine
		Kmt = Kmt & " SELECT @SUBE_ID = a_id FROM @sube WHERE satno = @Z" & vbNewLine
		' Resets the row counter for each branch so that every branch sees all affected kasa rows.
		Kmt = Kmt & " SET @X = 1" & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " SELECT @maxkay = satno FROM @abc" & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " WHILE  @X <= @maxkay" & vbNewLine
		Kmt = Kmt & " BEGIN" & vbNewLine
		Kmt = Kmt & "   SELECT @REF_ID = a_id FROM @abc WHERE satno = @X" & vbNewLine
		' The same refresh-or-insert rule keyed on (a_ref_id, a_sube_id), applied to
		' JetTrans_kasa. Every affected row is logged without any value comparison.
		Kmt = Kmt & "    IF EXISTS(SELECT *  FROM  " & KUL.tfrm & "JetTrans_kasa  WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID )" & vbNewLine
		Kmt = Kmt & "    BEGIN" & vbNewLine
		Kmt = Kmt & "    UPDATE " & KUL.tfrm & "JetTrans_kasa SET a_tarih = getdate() WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID  " & vbNewLine
		Kmt = Kmt & "    END" & vbNewLine
		Kmt = Kmt & "    ELSE" & vbNewLine
		Kmt = Kmt & "    BEGIN" & vbNewLine
		Kmt = Kmt & "    INSERT INTO  " & KUL.tfrm & "JetTrans_kasa (a_ref_id, a_sube_id, a_tarih) VALUES ( @REF_ID ,  @SUBE_ID ,getdate()) " & vbNewLine
		Kmt = Kmt & "    END" & vbNewLine
		Kmt = Kmt & "   " & vbNewLine
		Kmt = Kmt & "   SET @X = @X + 1" & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " END" & vbNewLine
		Kmt = Kmt & "   " & vbNewLine
		Kmt = Kmt & "   SET @Z = @Z + 1" & vbNewLine
		Kmt = Kmt & " " & vbNewLine
		Kmt = Kmt & " END" & vbNewLine
		Kmt = Kmt & "/* ------------------------------------------------------------- */" & vbNewLine
		Kmt = Kmt & "/* ------------------------------------------------------------- */" & vbNewLine


		Kmt = Kmt & "  END" & vbNewLine
		' Sends the CREATE TRIGGER script for kasa as its own batch.
		SQL_KOS_2005(B_SQL, Kmt, False)

	End Sub

End Class
