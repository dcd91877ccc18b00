Imports System.Data.SqlClient
Imports lannolix.eyazdll4
Partial Public Class Ana
    Inherits Form

    ''' <summary>
    ''' Builds and installs an AFTER trigger on the prefixed banka table. The trigger writes a
    ''' change log row for every changed bank record, paired with every branch in the prefixed sube
    ''' table. TUR is pasted into both the trigger name and the AFTER clause, so it must be a
    ''' trigger event keyword. Calling once with "INSERT" and once with "UPDATE" leaves two separate
    ''' triggers on the same table, TG_INSERT_&lt;prefix&gt;banka_JetTrans and
    ''' TG_UPDATE_&lt;prefix&gt;banka_JetTrans. KUL.tfrm is put in front of every table and trigger
    ''' name built here.
    ''' </summary>
    Public Sub Trig_banka(ByVal TUR As String)
        ' SS is reused. It first holds the DROP text, and is then overwritten, not appended to, by
        ' the CREATE text.
        Dim SS As String = ""
        ' The old trigger is dropped first because CREATE TRIGGER fails if a trigger with that
        ' name already exists. On the first run there is nothing to drop.
        SS = "DROP TRIGGER [dbo].[TG_" & TUR & "_" & KUL.tfrm & "banka_JetTrans] "
        ' No result from this call is read, so the method goes on to the CREATE step whether or
        ' not a trigger was there to drop.
        SQL_KOS_2005(B_SQL, SS, False)

        ' CREATE TRIGGER must be the only statement in its batch. That is why the drop goes in a
        ' separate call and the body is sent alone below.
        SS = "CREATE TRIGGER [dbo].[TG_" & TUR & "_" & KUL.tfrm & "banka_JetTrans] " & vbCrLf
        ' The watched table is in dbo and carries the same prefix as the log table and the branch
        ' table, so all three must exist under one prefix.
        SS = SS & "    ON  [dbo].[" & KUL.tfrm & "banka]" & vbCrLf
        ' TUR becomes the firing event. A TUR that matches neither If test below still creates a
        ' trigger, but @abc then stays empty and the inner loop writes nothing.
        SS = SS & "  AFTER " & TUR & "" & vbCrLf
        SS = SS & "  AS " & vbCrLf
        SS = SS & "  BEGIN" & vbCrLf
        SS = SS & "" & vbCrLf
        SS = SS & "/* ------------------------------------------------------------- */" & vbCrLf
        SS = SS & "/* -Değişen Bilgilerin Loglanması------------------------------- */" & vbCrLf
        SS = SS & "/* ------------------------------------------------------------- */" & vbCrLf
        ' @Z counts branches and @X counts changed rows. Both are set to 1 before their loops
        ' because ROW_NUMBER starts its numbering at 1.
        SS = SS & " DECLARE @Z int " & vbCrLf
        SS = SS & " DECLARE @X int " & vbCrLf
        SS = SS & " DECLARE @REF_ID INT" & vbCrLf
        SS = SS & " DECLARE @SUBE_ID INT" & vbCrLf
        ' The two upper bounds are float while the counters are int. SQL Server converts the int
        ' side for the comparison, and whole row counts are exact in float.
        SS = SS & " DECLARE @maxsube float" & vbCrLf
        SS = SS & " DECLARE @maxkay float" & vbCrLf
        ' @abc is a table variable local to one firing, so each statement that fires the trigger
        ' starts with a fresh list of changed ids.
        SS = SS & " DECLARE @abc TABLE " & vbCrLf
        SS = SS & " (" & vbCrLf
        SS = SS & "    satno int, a_id int " & vbCrLf
        SS = SS & " )" & vbCrLf
        ' The two tests are exclusive, so at most one of the sources, inserted or DELETED, fills
        ' @abc.
        If TUR = "INSERT" Then
            ' ROW_NUMBER numbers the affected rows from 1 with no gaps, so the WHILE loop below
            ' can fetch them one by one through satno.
            SS = SS & " INSERT INTO @abc SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM inserted " & vbCrLf
        End If
        If TUR = "UPDATE" Then
            ' For UPDATE the ids come from the deleted rows, which hold the values from before the
            ' change.
            SS = SS & " INSERT INTO @abc SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM DELETED " & vbCrLf
        End If
        SS = SS & " " & vbCrLf
        ' @sube mirrors @abc. Each branch id gets a gap-free satno, so the outer loop can fetch
        ' branches by position.
        SS = SS & " DECLARE @sube TABLE " & vbCrLf
        SS = SS & " (" & vbCrLf
        SS = SS & "    satno int, a_id int " & vbCrLf
        SS = SS & " )" & vbCrLf
        ' Branches are read when the trigger fires. A branch added later gets log rows only for
        ' changes made after it exists.
        SS = SS & " INSERT INTO @sube SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM " & KUL.tfrm & "sube " & vbCrLf
        SS = SS & " " & vbCrLf
        ' @Z is set only here. The outer loop then advances it one branch at a time until it
        ' passes @maxsube.
        SS = SS & " SET @Z = 1" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " " & vbCrLf
        ' The satno taken from @sube becomes the outer loop's bound. With 3 branches the satno
        ' values are 1, 2 and 3, and the loop runs while @Z is at most the value assigned here.
        SS = SS & " SELECT @maxsube = satno FROM @sube" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " " & vbCrLf
        ' If sube is empty, @maxsube stays NULL, the comparison is never true and nothing is
        ' logged. The inner loop behaves the same way when @abc is empty.
        SS = SS & " WHILE  @Z <= @maxsube" & vbCrLf
        SS = SS & " BEGIN" & vbCrLf
        ' Each pass picks the branch at position @Z. Every log row written during this pass
        ' carries that branch id as a_sube_id.
        SS = SS & " SELECT @SUBE_ID = a_id FROM @sube WHERE satno = @Z" & vbCrLf
        ' @X is reset for every branch, so the full list of changed ids is walked again for each
        ' branch.
        SS = SS & " SET @X = 1" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " " & vbCrLf
        ' For example, 3 branches and an UPDATE of 2 rows give 3 × 2 = 6 lookups, one for each
        ' record and branch pair.
        SS = SS & " SELECT @maxkay = satno FROM @abc" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " WHILE  @X <= @maxkay" & vbCrLf
        SS = SS & " BEGIN" & vbCrLf
        ' @REF_ID takes the changed record's id at position @X. For UPDATE this is the id from
        ' before the change, because @abc was filled from DELETED.
        SS = SS & "   SELECT @REF_ID = a_id FROM @abc WHERE satno = @X" & vbCrLf
        ' This check and update keep the log at one row per record and branch. A record changed
        ' again before it is sent only gets a newer a_tarih, so the transfer reads one row per
        ' record, not one per change.
        SS = SS & "    IF EXISTS(SELECT *  FROM  " & KUL.tfrm & "JetTrans_banka  WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID )" & vbCrLf
        SS = SS & "    BEGIN" & vbCrLf
        ' A repeat change only moves a_tarih forward to the time of this firing. a_ref_id and
        ' a_sube_id stay as they are and act as the row's key.
        SS = SS & "    UPDATE " & KUL.tfrm & "JetTrans_banka SET a_tarih = getdate() WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID  " & vbCrLf
        SS = SS & "    END" & vbCrLf
        SS = SS & "    ELSE" & vbCrLf
        SS = SS & "    BEGIN" & vbCrLf
        ' The first change for a record and branch pair adds the row, stamped with the server time
        ' from getdate().
        SS = SS & "    INSERT INTO  " & KUL.tfrm & "JetTrans_banka (a_ref_id, a_sube_id, a_tarih) VALUES ( @REF_ID ,  @SUBE_ID ,getdate()) " & vbCrLf
        SS = SS & "    END" & vbCrLf
        SS = SS & "   " & vbCrLf
        ' Without these increments the loops would never end, and the statement that fired the
        ' trigger would not complete.
        SS = SS & "   SET @X = @X + 1" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " END" & vbCrLf
        SS = SS & "   " & vbCrLf
        SS = SS & "   SET @Z = @Z + 1" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " END" & vbCrLf
        SS = SS & "/* ------------------------------------------------------------- */" & vbCrLf
        SS = SS & "/* ------------------------------------------------------------- */" & vbCrLf
        SS = SS & "  END" & vbCrLf
        ' The CREATE text goes as its own batch. If SQL Server rejects it, the table is left with
        ' no trigger of this name, because the drop above has already run.
        SQL_KOS_2005(B_SQL, SS, False)

    End Sub
    ''' <summary>
    ''' Same steps as Trig_banka. The trigger and log table are named depo, while the watched table
    ''' is ambar.
    ''' </summary>
    Public Sub Trig_depo(ByVal TUR As String)
        Dim SS As String = ""
        SS = "DROP TRIGGER [dbo].[TG_" & TUR & "_" & KUL.tfrm & "depo_JetTrans] "
        SQL_KOS_2005(B_SQL, SS, False)

        ' The trigger name carries TUR, so calls with INSERT and UPDATE build two triggers on
        ' ambar that run side by side.
        SS = "CREATE TRIGGER [dbo].[TG_" & TUR & "_" & KUL.tfrm & "depo_JetTrans] " & vbCrLf
        SS = SS & "    ON  [dbo].[" & KUL.tfrm & "ambar]" & vbCrLf
        SS = SS & "  AFTER " & TUR & "" & vbCrLf
        SS = SS & "  AS " & vbCrLf
        SS = SS & "  BEGIN" & vbCrLf
        SS = SS & "" & vbCrLf
        SS = SS & "/* ------------------------------------------------------------- */" & vbCrLf
        SS = SS & "/* -Değişen Bilgilerin Loglanması------------------------------- */" & vbCrLf
        SS = SS & "/* ------------------------------------------------------------- */" & vbCrLf
        SS = SS & " DECLARE @Z int " & vbCrLf
        SS = SS & " DECLARE @X int " & vbCrLf
        SS = SS & " DECLARE @REF_ID INT" & vbCrLf
        SS = SS & " DECLARE @SUBE_ID INT" & vbCrLf
        SS = SS & " DECLARE @maxsube float" & vbCrLf
        SS = SS & " DECLARE @maxkay float" & vbCrLf
        SS = SS & " DECLARE @abc TABLE " & vbCrLf
        SS = SS & " (" & vbCrLf
        SS = SS & "    satno int, a_id int " & vbCrLf
        SS = SS & " )" & vbCrLf
        ' For INSERT, the logged ids are the a_id values of the new ambar rows.
        If TUR = "INSERT" Then
            SS = SS & " INSERT INTO @abc SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM inserted " & vbCrLf
        End If
        If TUR = "UPDATE" Then
            SS = SS & " INSERT INTO @abc SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM DELETED " & vbCrLf
        End If
        SS = SS & " " & vbCrLf
        SS = SS & " DECLARE @sube TABLE " & vbCrLf
        SS = SS & " (" & vbCrLf
        SS = SS & "    satno int, a_id int " & vbCrLf
        SS = SS & " )" & vbCrLf
        ' The ambar ids are paired with every branch id. One inserted ambar row and 4 branches
        ' give 4 rows in JetTrans_depo, one per branch.
        SS = SS & " INSERT INTO @sube SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM " & KUL.tfrm & "sube " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " SET @Z = 1" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " SELECT @maxsube = satno FROM @sube" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " WHILE  @Z <= @maxsube" & vbCrLf
        SS = SS & " BEGIN" & vbCrLf
        SS = SS & " SELECT @SUBE_ID = a_id FROM @sube WHERE satno = @Z" & vbCrLf
        SS = SS & " SET @X = 1" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " SELECT @maxkay = satno FROM @abc" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " WHILE  @X <= @maxkay" & vbCrLf
        SS = SS & " BEGIN" & vbCrLf
        SS = SS & "   SELECT @REF_ID = a_id FROM @abc WHERE satno = @X" & vbCrLf
        ' Rows in the depo log are matched by the ambar id and the branch id together. A change to
        ' the same ambar row for the same branch finds the existing row.
        SS = SS & "    IF EXISTS(SELECT *  FROM  " & KUL.tfrm & "JetTrans_depo  WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID )" & vbCrLf
        SS = SS & "    BEGIN" & vbCrLf
        SS = SS & "    UPDATE " & KUL.tfrm & "JetTrans_depo SET a_tarih = getdate() WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID  " & vbCrLf
        SS = SS & "    END" & vbCrLf
        SS = SS & "    ELSE" & vbCrLf
        SS = SS & "    BEGIN" & vbCrLf
        SS = SS & "    INSERT INTO  " & KUL.tfrm & "JetTrans_depo (a_ref_id, a_sube_id, a_tarih) VALUES ( @REF_ID ,  @SUBE_ID ,getdate()) " & vbCrLf
        SS = SS & "    END" & vbCrLf
        SS = SS & "   " & vbCrLf
        SS = SS & "   SET @X = @X + 1" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " END" & vbCrLf
        SS = SS & "   " & vbCrLf
        SS = SS & "   SET @Z = @Z + 1" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " END" & vbCrLf
        SS = SS & "/* ------------------------------------------------------------- */" & vbCrLf
        SS = SS & "/* ------------------------------------------------------------- */" & vbCrLf
        SS = SS & "  END" & vbCrLf
        ' The order matches Trig_banka: the drop runs first, so the trigger name is free when this
        ' CREATE arrives.
        SQL_KOS_2005(B_SQL, SS, False)

    End Sub
    ''' <summary>
    ''' Same steps as Trig_banka, for the personel table and its JetTrans_personel log.
    ''' </summary>
    Public Sub Trig_personel(ByVal TUR As String)
        Dim SS As String = ""
        SS = "DROP TRIGGER [dbo].[TG_" & TUR & "_" & KUL.tfrm & "personel_JetTrans] "
        SQL_KOS_2005(B_SQL, SS, False)

        SS = "CREATE TRIGGER [dbo].[TG_" & TUR & "_" & KUL.tfrm & "personel_JetTrans] " & vbCrLf
        ' The trigger watches the prefixed personel table, so the a_id values written to
        ' JetTrans_personel are personel ids.
        SS = SS & "    ON  [dbo].[" & KUL.tfrm & "personel]" & vbCrLf
        SS = SS & "  AFTER " & TUR & "" & vbCrLf
        SS = SS & "  AS " & vbCrLf
        SS = SS & "  BEGIN" & vbCrLf
        SS = SS & "" & vbCrLf
        SS = SS & "/* ------------------------------------------------------------- */" & vbCrLf
        SS = SS & "/* -Değişen Bilgilerin Loglanması------------------------------- */" & vbCrLf
        SS = SS & "/* ------------------------------------------------------------- */" & vbCrLf
        SS = SS & " DECLARE @Z int " & vbCrLf
        SS = SS & " DECLARE @X int " & vbCrLf
        SS = SS & " DECLARE @REF_ID INT" & vbCrLf
        SS = SS & " DECLARE @SUBE_ID INT" & vbCrLf
        SS = SS & " DECLARE @maxsube float" & vbCrLf
        SS = SS & " DECLARE @maxkay float" & vbCrLf
        SS = SS & " DECLARE @abc TABLE " & vbCrLf
        SS = SS & " (" & vbCrLf
        SS = SS & "    satno int, a_id int " & vbCrLf
        SS = SS & " )" & vbCrLf
        If TUR = "INSERT" Then
            SS = SS & " INSERT INTO @abc SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM inserted " & vbCrLf
        End If
        ' Because UPDATE reads DELETED, a change to a personel row's own a_id is logged under its
        ' old id, not the new one.
        If TUR = "UPDATE" Then
            SS = SS & " INSERT INTO @abc SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM DELETED " & vbCrLf
        End If
        SS = SS & " " & vbCrLf
        SS = SS & " DECLARE @sube TABLE " & vbCrLf
        SS = SS & " (" & vbCrLf
        SS = SS & "    satno int, a_id int " & vbCrLf
        SS = SS & " )" & vbCrLf
        SS = SS & " INSERT INTO @sube SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM " & KUL.tfrm & "sube " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " SET @Z = 1" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " SELECT @maxsube = satno FROM @sube" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " WHILE  @Z <= @maxsube" & vbCrLf
        SS = SS & " BEGIN" & vbCrLf
        SS = SS & " SELECT @SUBE_ID = a_id FROM @sube WHERE satno = @Z" & vbCrLf
        SS = SS & " SET @X = 1" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " SELECT @maxkay = satno FROM @abc" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " WHILE  @X <= @maxkay" & vbCrLf
        SS = SS & " BEGIN" & vbCrLf
        SS = SS & "   SELECT @REF_ID = a_id FROM @abc WHERE satno = @X" & vbCrLf
        ' A second update of the same personel row before any transfer finds its row here and only
        ' refreshes a_tarih for each branch.
        SS = SS & "    IF EXISTS(SELECT *  FROM  " & KUL.tfrm & "JetTrans_personel  WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID )" & vbCrLf
        SS = SS & "    BEGIN" & vbCrLf
        SS = SS & "    UPDATE " & KUL.tfrm & "JetTrans_personel SET a_tarih = getdate() WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID  " & vbCrLf
        SS = SS & "    END" & vbCrLf
        SS = SS & "    ELSE" & vbCrLf
        SS = SS & "    BEGIN" & vbCrLf
        SS = SS & "    INSERT INTO  " & KUL.tfrm & "JetTrans_personel (a_ref_id, a_sube_id, a_tarih) VALUES ( @REF_ID ,  @SUBE_ID ,getdate()) " & vbCrLf
        SS = SS & "    END" & vbCrLf
        SS = SS & "   " & vbCrLf
        SS = SS & "   SET @X = @X + 1" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " END" & vbCrLf
        SS = SS & "   " & vbCrLf
        SS = SS & "   SET @Z = @Z + 1" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " END" & vbCrLf
        SS = SS & "/* ------------------------------------------------------------- */" & vbCrLf
        SS = SS & "/* ------------------------------------------------------------- */" & vbCrLf
        SS = SS & "  END" & vbCrLf
        ' As in the other methods, the body is sent after the drop, in a batch of its own.
        SQL_KOS_2005(B_SQL, SS, False)

    End Sub
    ''' <summary>
    ''' Logs changes to the branch table itself. The trigger fires AFTER the change, so a newly
    ''' inserted branch is already in sube and gets a log row for its own record.
    ''' </summary>
    Public Sub Trig_sube(ByVal TUR As String)
        Dim SS As String = ""
        SS = "DROP TRIGGER [dbo].[TG_" & TUR & "_" & KUL.tfrm & "sube_JetTrans] "
        SQL_KOS_2005(B_SQL, SS, False)

        SS = "CREATE TRIGGER [dbo].[TG_" & TUR & "_" & KUL.tfrm & "sube_JetTrans] " & vbCrLf
        ' The trigger watches the same table its body reads branches from, so a change to a branch
        ' is logged against every branch, the changed one included.
        SS = SS & "    ON  [dbo].[" & KUL.tfrm & "sube]" & vbCrLf
        SS = SS & "  AFTER " & TUR & "" & vbCrLf
        SS = SS & "  AS " & vbCrLf
        SS = SS & "  BEGIN" & vbCrLf
        SS = SS & "" & vbCrLf
        SS = SS & "/* ------------------------------------------------------------- */" & vbCrLf
        SS = SS & "/* -Değişen Bilgilerin Loglanması------------------------------- */" & vbCrLf
        SS = SS & "/* ------------------------------------------------------------- */" & vbCrLf
        SS = SS & " DECLARE @Z int " & vbCrLf
        SS = SS & " DECLARE @X int " & vbCrLf
        SS = SS & " DECLARE @REF_ID INT" & vbCrLf
        SS = SS & " DECLARE @SUBE_ID INT" & vbCrLf
        SS = SS & " DECLARE @maxsube float" & vbCrLf
        SS = SS & " DECLARE @maxkay float" & vbCrLf
        SS = SS & " DECLARE @abc TABLE " & vbCrLf
        SS = SS & " (" & vbCrLf
        SS = SS & "    satno int, a_id int " & vbCrLf
        SS = SS & " )" & vbCrLf
        If TUR = "INSERT" Then
            SS = SS & " INSERT INTO @abc SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM inserted " & vbCrLf
        End If
        If TUR = "UPDATE" Then
            ' For UPDATE, @abc holds the branch ids from before the change, while @sube below is
            ' read from sube as it stands after the change.
            SS = SS & " INSERT INTO @abc SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM DELETED " & vbCrLf
        End If
        SS = SS & " " & vbCrLf
        SS = SS & " DECLARE @sube TABLE " & vbCrLf
        SS = SS & " (" & vbCrLf
        SS = SS & "    satno int, a_id int " & vbCrLf
        SS = SS & " )" & vbCrLf
        ' With 2 branches already present and 1 inserted, @sube holds 3 rows and @abc holds 1.
        ' JetTrans_sube then gets 3 rows, each with a_ref_id set to the new branch id and
        ' a_sube_id set to one of the 3 branch ids.
        SS = SS & " INSERT INTO @sube SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM " & KUL.tfrm & "sube " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " SET @Z = 1" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " SELECT @maxsube = satno FROM @sube" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " WHILE  @Z <= @maxsube" & vbCrLf
        SS = SS & " BEGIN" & vbCrLf
        SS = SS & " SELECT @SUBE_ID = a_id FROM @sube WHERE satno = @Z" & vbCrLf
        SS = SS & " SET @X = 1" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " SELECT @maxkay = satno FROM @abc" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " WHILE  @X <= @maxkay" & vbCrLf
        SS = SS & " BEGIN" & vbCrLf
        SS = SS & "   SELECT @REF_ID = a_id FROM @abc WHERE satno = @X" & vbCrLf
        ' The sube log is keyed by the changed branch id and the receiving branch id, so the two
        ' columns can hold the same value when a branch's own row is logged for itself.
        SS = SS & "    IF EXISTS(SELECT *  FROM  " & KUL.tfrm & "JetTrans_sube  WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID )" & vbCrLf
        SS = SS & "    BEGIN" & vbCrLf
        SS = SS & "    UPDATE " & KUL.tfrm & "JetTrans_sube SET a_tarih = getdate() WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID  " & vbCrLf
        SS = SS & "    END" & vbCrLf
        SS = SS & "    ELSE" & vbCrLf
        SS = SS & "    BEGIN" & vbCrLf
        SS = SS & "    INSERT INTO  " & KUL.tfrm & "JetTrans_sube (a_ref_id, a_sube_id, a_tarih) VALUES ( @REF_ID ,  @SUBE_ID ,getdate()) " & vbCrLf
        SS = SS & "    END" & vbCrLf
        SS = SS & "   " & vbCrLf
        SS = SS & "   SET @X = @X + 1" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " END" & vbCrLf
        SS = SS & "   " & vbCrLf
        SS = SS & "   SET @Z = @Z + 1" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " END" & vbCrLf
        SS = SS & "/* ------------------------------------------------------------- */" & vbCrLf
        SS = SS & "/* ------------------------------------------------------------- */" & vbCrLf
        SS = SS & "  END" & vbCrLf
        SQL_KOS_2005(B_SQL, SS, False)

    End Sub
    ''' <summary>
    ''' Unlike the other methods, the watched table and the log table here have fixed names and do
    ''' not take KUL.tfrm. Only the branch list still comes from the prefixed sube table.
    ''' </summary>
    Public Sub Trig_user(ByVal TUR As String)
        Dim SS As String = ""
        ' The trigger name has no prefix. Calls made under different KUL.tfrm values therefore
        ' replace the same trigger, and the last call decides which prefixed sube table it reads.
        SS = "DROP TRIGGER [dbo].[TG_" & TUR & "_tbl_user_JetTrans] "
        SQL_KOS_2005(B_SQL, SS, False)

        SS = "CREATE TRIGGER [dbo].[TG_" & TUR & "_tbl_user_JetTrans] " & vbCrLf
        ' The watched table is dbo.tbl_user whatever KUL.tfrm holds.
        SS = SS & "    ON  [dbo].[tbl_user]" & vbCrLf
        SS = SS & "  AFTER " & TUR & "" & vbCrLf
        SS = SS & "  AS " & vbCrLf
        SS = SS & "  BEGIN" & vbCrLf
        SS = SS & "" & vbCrLf
        SS = SS & "/* ------------------------------------------------------------- */" & vbCrLf
        SS = SS & "/* -Değişen Bilgilerin Loglanması------------------------------- */" & vbCrLf
        SS = SS & "/* ------------------------------------------------------------- */" & vbCrLf
        SS = SS & " DECLARE @Z int " & vbCrLf
        SS = SS & " DECLARE @X int " & vbCrLf
        SS = SS & " DECLARE @REF_ID INT" & vbCrLf
        SS = SS & " DECLARE @SUBE_ID INT" & vbCrLf
        SS = SS & " DECLARE @maxsube float" & vbCrLf
        SS = SS & " DECLARE @maxkay float" & vbCrLf
        SS = SS & " DECLARE @abc TABLE " & vbCrLf
        SS = SS & " (" & vbCrLf
        SS = SS & "    satno int, a_id int " & vbCrLf
        SS = SS & " )" & vbCrLf
        If TUR = "INSERT" Then
            SS = SS & " INSERT INTO @abc SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM inserted " & vbCrLf
        End If
        If TUR = "UPDATE" Then
            SS = SS & " INSERT INTO @abc SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM DELETED " & vbCrLf
        End If
        SS = SS & " " & vbCrLf
        SS = SS & " DECLARE @sube TABLE " & vbCrLf
        SS = SS & " (" & vbCrLf
        SS = SS & "    satno int, a_id int " & vbCrLf
        SS = SS & " )" & vbCrLf
        ' This is the only prefixed name in the user trigger. The branch table with the current
        ' prefix must exist when the trigger fires.
        SS = SS & " INSERT INTO @sube SELECT ROW_NUMBER() OVER(ORDER BY a_id) as satno, a_id FROM " & KUL.tfrm & "sube " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " SET @Z = 1" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " SELECT @maxsube = satno FROM @sube" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " WHILE  @Z <= @maxsube" & vbCrLf
        SS = SS & " BEGIN" & vbCrLf
        SS = SS & " SELECT @SUBE_ID = a_id FROM @sube WHERE satno = @Z" & vbCrLf
        SS = SS & " SET @X = 1" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " SELECT @maxkay = satno FROM @abc" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " WHILE  @X <= @maxkay" & vbCrLf
        SS = SS & " BEGIN" & vbCrLf
        SS = SS & "   SELECT @REF_ID = a_id FROM @abc WHERE satno = @X" & vbCrLf
        ' The log table tbl_JetTrans_user also has a fixed name. Its rows are matched by the user
        ' id and the branch id.
        SS = SS & "    IF EXISTS(SELECT *  FROM  tbl_JetTrans_user  WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID )" & vbCrLf
        SS = SS & "    BEGIN" & vbCrLf
        SS = SS & "    UPDATE tbl_JetTrans_user SET a_tarih = getdate() WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID  " & vbCrLf
        SS = SS & "    END" & vbCrLf
        SS = SS & "    ELSE" & vbCrLf
        SS = SS & "    BEGIN" & vbCrLf
        SS = SS & "    INSERT INTO  tbl_JetTrans_user (a_ref_id, a_sube_id, a_tarih) VALUES ( @REF_ID ,  @SUBE_ID ,getdate()) " & vbCrLf
        SS = SS & "    END" & vbCrLf
        SS = SS & "   " & vbCrLf
        SS = SS & "   SET @X = @X + 1" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " END" & vbCrLf
        SS = SS & "   " & vbCrLf
        SS = SS & "   SET @Z = @Z + 1" & vbCrLf
        SS = SS & " " & vbCrLf
        SS = SS & " END" & vbCrLf
        SS = SS & "/* ------------------------------------------------------------- */" & vbCrLf
        SS = SS & "/* ------------------------------------------------------------- */" & vbCrLf
        SS = SS & "  END" & vbCrLf
        SQL_KOS_2005(B_SQL, SS, False)

    End Sub
    ''' <summary>
    ''' One trigger covers both INSERT and UPDATE, so this method takes no TUR. Its name is fixed
    ''' rather than built from the prefix, so every call replaces the same trigger.
    ''' </summary>
    Public Sub Trig_Sipmas()
        ' SS starts empty, so the append below leaves only the DROP text in it.
        Dim SS As String = String.Empty

        ' The drop uses the same fixed name as the CREATE below. Each call removes the trigger
        ' built by the previous call, whatever prefix that call used.
        SS = SS & " DROP TRIGGER sipmasINSUPD " & vbCrLf
        ' No result of the drop is read, so the CREATE below is sent even when no trigger existed.
        SQL_KOS_2005(B_SQL, SS, False)

        SS = " CREATE TRIGGER sipmasINSUPD " & vbCrLf
        ' The watched table is the prefix followed by 01_sipmas, named without dbo or brackets,
        ' unlike the other methods.
        SS = SS & " ON " & KUL.tfrm & "01_sipmas " & vbCrLf
        ' One trigger handles both events. On UPDATE both inserted and deleted hold rows, while on
        ' INSERT only inserted does.
        SS = SS & " AFTER INSERT, UPDATE  " & vbCrLf
        SS = SS & " AS  " & vbCrLf
        SS = SS & " BEGIN " & vbCrLf
        SS = SS & "  " & vbCrLf
        ' Setting a value inside DECLARE needs SQL Server 2008 or later.
        SS = SS & " DECLARE @Z INT = 1 " & vbCrLf
        ' @X gets 1 here, but the outer loop sets it to 1 again before each inner loop, so that
        ' reset is the one each pass relies on.
        SS = SS & " DECLARE @X INT  = 1  " & vbCrLf
        SS = SS & " DECLARE @REF_ID INT " & vbCrLf
        SS = SS & " DECLARE @REF_TUR INT " & vbCrLf
        SS = SS & " DECLARE @SUBE_ID INT  " & vbCrLf
        SS = SS & " DECLARE @MAXSUBE FLOAT " & vbCrLf
        SS = SS & " DECLARE @MAXKAY FLOAT " & vbCrLf
        SS = SS & "  " & vbCrLf
        SS = SS & " DECLARE @abc TABLE  " & vbCrLf
        SS = SS & " ( " & vbCrLf
        ' a_tur is carried with each id so the log can keep records that share an id but differ in
        ' a_tur apart.
        SS = SS & " satno int, a_id int , a_tur int " & vbCrLf
        SS = SS & " ) " & vbCrLf
        SS = SS & "  " & vbCrLf
        ' On an insert the deleted table is empty, so only the new rows are added to @abc.
        SS = SS & " INSERT INTO @abc SELECT ROW_NUMBER() OVER(ORDER BY a_id) AS satno , a_id ,a_tur FROM inserted " & vbCrLf
        SS = SS & "  " & vbCrLf
        ' For UPDATE, deleted adds the before-change rows, each with its old a_tur, numbered by a
        ' second ROW_NUMBER that also starts at 1.
        SS = SS & " INSERT INTO @abc SELECT ROW_NUMBER() OVER(ORDER BY a_id) AS satno , a_id , a_tur FROM deleted " & vbCrLf
        SS = SS & "  " & vbCrLf
        SS = SS & " DECLARE @SUBE TABLE " & vbCrLf
        SS = SS & " ( " & vbCrLf
        SS = SS & " satno int ,a_id int " & vbCrLf
        SS = SS & " ) " & vbCrLf
        SS = SS & "  " & vbCrLf
        ' Branches come from the prefixed sube table, while the log table below,
        ' tbl_JetTrans_sipmas, has a fixed name.
        SS = SS & " INSERT INTO @SUBE SELECT ROW_NUMBER() OVER (ORDER BY a_id) AS  satno ,a_id FROM " & KUL.tfrm & "sube " & vbCrLf
        SS = SS & "  " & vbCrLf
        SS = SS & " SELECT @MAXSUBE = satno FROM @SUBE " & vbCrLf
        SS = SS & "  " & vbCrLf
        SS = SS & " WHILE @Z <=@MAXSUBE " & vbCrLf
        ' The vbTab characters only indent the stored trigger text and do not change how SQL
        ' Server runs it.
        SS = SS & " " & vbTab & "BEGIN " & vbCrLf
        SS = SS & " " & vbTab & vbTab & "SELECT @SUBE_ID = a_id FROM @SUBE WHERE satno = @Z " & vbCrLf
        SS = SS & " " & vbTab & vbTab & "SET @X = 1 " & vbCrLf
        SS = SS & " " & vbTab & vbTab & "SELECT @MAXKAY = satno FROM @abc " & vbCrLf
        SS = SS & "  " & vbCrLf
        SS = SS & " " & vbTab & vbTab & "WHILE @x <= @MAXKAY " & vbCrLf
        SS = SS & " " & vbTab & vbTab & vbTab & "BEGIN " & vbCrLf
        ' @REF_TUR is read together with @REF_ID, so the existence check and the write below use
        ' the pair taken from the same @abc row.
        SS = SS & " " & vbTab & vbTab & vbTab & vbTab & "SELECT @REF_ID = a_id, @REF_TUR = a_tur FROM @abc WHERE satno = @X " & vbCrLf
        ' a_ref_tur is part of the match. Rows with a_id 5 and a_tur 1 and 2 therefore give two
        ' separate log rows for each branch.
        SS = SS & " " & vbTab & vbTab & vbTab & vbTab & "IF EXISTS(SELECT * FROM tbl_JetTrans_sipmas WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID AND a_ref_tur = @REF_TUR) " & vbCrLf
        SS = SS & " " & vbTab & vbTab & vbTab & vbTab & vbTab & "BEGIN " & vbCrLf
        ' A repeat change for the same id, type and branch only refreshes a_tarih, so there is one
        ' log row per combination.
        SS = SS & " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "UPDATE tbl_JetTrans_sipmas SET a_tarih = GETDATE() WHERE a_ref_id = @REF_ID AND a_sube_id = @SUBE_ID AND a_ref_tur = @REF_TUR " & vbCrLf
        SS = SS & " " & vbTab & vbTab & vbTab & vbTab & vbTab & "END " & vbCrLf
        SS = SS & " " & vbTab & vbTab & vbTab & vbTab & "ELSE " & vbCrLf
        SS = SS & " " & vbTab & vbTab & vbTab & vbTab & vbTab & "BEGIN " & vbCrLf
        SS = SS & " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "INSERT INTO tbl_JetTrans_sipmas (a_ref_id,a_sube_id,a_ref_tur,a_tarih) VALUES (@REF_ID,@SUBE_ID,@REF_TUR,GETDATE()) " & vbCrLf
        SS = SS & " " & vbTab & vbTab & vbTab & vbTab & vbTab & "END " & vbCrLf
        SS = SS & " " & vbTab & vbTab & vbTab & vbTab & "SET @X = @X + 1 " & vbCrLf
        SS = SS & " " & vbTab & vbTab & vbTab & "END " & vbCrLf
        SS = SS & " " & vbTab & vbTab & "SET @Z  = @Z + 1 " & vbCrLf
        SS = SS & " " & vbTab & "END " & vbCrLf
        SS = SS & " END " & vbCrLf
        ' The CREATE goes in its own batch after the drop, as the CREATE TRIGGER rule requires.
        SQL_KOS_2005(B_SQL, SS, False)

    End Sub

End Class
