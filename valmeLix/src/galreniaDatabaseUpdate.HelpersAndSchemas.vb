' Applies per-version schema changes to several module databases, keyed by a version string. Each
' *_structure method picks a handler for that key, and the handler resolves the real database name
' with talderexDatabaseName. It then hands labelled ALTER and UPDATE statements to
' talderexDB.addToList, storing each result in the shared field ra. Most handlers then call
' mbrtnoUpdate, which adds and backfills the mbrtno column and its unique index, and
' charFieldUpdate, which writes and runs a script turning short varchar columns into CHAR. Every
' method catches its own exceptions into talderexErrorHandler, so a failure in one step does not
' abort the caller's later steps.
Partial Public Class galreniaDatabaseUpdate

    ''' <summary>
    ''' Unlike the other helpers, this one executes its statements immediately, through a script
    ''' file, rather than handing them to talderexDB.addToList.
    ''' </summary>
    Private Sub charFieldUpdate(ByVal dbsOf As String)
        Try
            Dim i As Integer
            Dim FilePath As String
            Dim talderexFile As IO.StreamWriter
            Dim talderexSchedulerPath As String

            Dim dt1 As DataTable
            Dim dr1 As DataRow

            ' The script folder is the configured ToolsPath entry with "\Scripts" appended; it is
            ' created if missing, and one file per database is named "<db>_charfield_update.sql".
            talderexSchedulerPath = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", "") & "\Scripts"
            FilePath = My.Computer.FileSystem.CombinePath(talderexSchedulerPath, dbsOf & "_charfield_update.sql")

            If Not IO.Directory.Exists(talderexSchedulerPath) Then IO.Directory.CreateDirectory(talderexSchedulerPath)
            ' Any previous script is removed and an empty file created, so the run contains only
            ' this pass's statements. Dispose releases the handle from File.Create so the writer
            ' below can reopen the file.
            If IO.File.Exists(FilePath) Then IO.File.Delete(FilePath)
            IO.File.Create(FilePath).Dispose()
            ' Builds one ALTER per varchar column of at most 50 characters, keeping its
            ' nullability and default. A NOT NULL varchar(20) with default '' becomes "ALTER TABLE
            ' `db`.`t` CHANGE COLUMN `c` `c` CHAR(20) NOT NULL DEFAULT '';". A nullable column
            ' with no default gets neither clause. MariaDB gives COLUMN_DEFAULT as an SQL literal
            ' ('' quoted text, NULL), so it is written as it stands.
            dt1 = talderexDbsTool.GetListTable("SELECT CONCAT('ALTER TABLE `', TABLE_SCHEMA, '`.`', TABLE_NAME, '` " & _
                                          "CHANGE COLUMN `', COLUMN_NAME, '` `', COLUMN_NAME, '` CHAR(', CHARACTER_MAXIMUM_LENGTH, ') ', " & _
                                          "CASE WHEN IS_NULLABLE = ""NO"" THEN ""NOT NULL"" ELSE """" END, '', " & _
                                          "IF (COLUMN_DEFAULT IS NULL, """", CONCAT("" DEFAULT "", COLUMN_DEFAULT)), ';') " & _
                                          "FROM INFORMATION_SCHEMA.COLUMNS " & _
                                          "WHERE TABLE_SCHEMA = '" & dbsOf & "' AND DATA_TYPE = 'varchar' AND CHARACTER_MAXIMUM_LENGTH <=50;", 1, False)

            ' The Using block disposes the writer and flushes every line before the script is
            ' executed below.
            talderexFile = New IO.StreamWriter(IO.File.Open(FilePath, IO.FileMode.OpenOrCreate))

            Using talderexFile
                ' Column 1 of each result row holds one generated ALTER statement, written one per
                ' line.
                For Each dr1 In dt1.Rows
                    talderexFile.WriteLine(dr1(1).ToString)
                Next
            End Using
            talderexFile.Close()
            i = 0
            ' The script file is run as a whole; an error during execution goes to the handler
            ' like any other exception.
            i = talderexDbsTool.talderexExecuteSQLScript(FilePath, False, "$$")
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Gives every table that has an mtno column an mbrtno column, fills it with a per-branch
    ''' running number and then adds a unique index on mbrtno and mdate. Tables without mtno are
    ''' skipped.
    ''' </summary>
    Private Sub mbrtnoUpdate(ByVal dbsOf As String)
        Dim dbsTools As New galreniaDatabaseUtilities
        Dim tableList As New DataTable
        Dim dt1 As DataTable
        Dim dt2 As DataTable
        Dim dr2() As DataRow

        Dim dv1 As DataView
        Dim i As Integer = 0
        Dim partDT As DataTable = Nothing
        Dim brids As String
        Dim tableTerminal As String = String.Empty

        ' The part of the configured name before the first underscore selects the database. A
        ' value "abc_xyz" is read as the database talderexDatabaseName returns for "abc", followed
        ' by ".abc_xyz".
        tableTerminal = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistRalviria, "=", "Value", "0010", "", "TableTerminal", "", "")
        tableTerminal = talderexGV.talderexDatabaseName(tableTerminal.Split("_"c)(0), False, "") & "." & tableTerminal
        ' These two queries run outside the Try. A failure here propagates to the caller's
        ' handler, so a caller such as svc_02_20220201 then skips its later charFieldUpdate call.
        dt2 = talderexDbsTool.GetListTable("SELECT * FROM " & tableTerminal, 1, False)
        ' dt2 holds every terminal row. dt1 holds each distinct fldtype, used below as a branch
        ' id.
        dt1 = talderexDbsTool.GetListTable("SELECT DISTINCT fldtype AS branchId FROM " & tableTerminal, 1, False)
        dv1 = Nothing
        dr2 = Nothing
        brids = String.Empty

        Try
            tableList = dbsTools.schema_table(dbsOf, "tables", "")
            ' pb1 advances once per table and is reset to 0 when the loop ends; both bars are
            ' sized to the table count.
            talderexDB.pb2.Maximum = tableList.Rows.Count
            talderexDB.pb2.Value = 0
            talderexDB.pb1.Value = 0
            talderexDB.pb1.Maximum = tableList.Rows.Count
            If (Not dt2 Is Nothing AndAlso dt2.Rows.Count > 0) Then
                For Each dr1 As DataRow In tableList.Rows
                    talderexDB.pb1.Value += 1
                    ' Column 2 of each schema_table row is used as the table name throughout the
                    ' loop.
                    i = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS " & _
                                                       "WHERE TABLE_SCHEMA = '" & dbsOf & "' AND " & _
                                                       "TABLE_NAME = '" & dr1(2) & "' AND " & _
                                                       "COLUMN_NAME IN ('mtno')", False)
                    If i = 0 Then
                    Else

                        'FIELD mbrtno
                        i = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM  INFORMATION_SCHEMA.COLUMNS " & _
                                                           "WHERE TABLE_SCHEMA = '" & dbsOf & "' AND " & _
                                                           "TABLE_NAME = '" & dr1(2) & "' AND " & _
                                                           "COLUMN_NAME = 'mbrtno'", False)
                        ' The mbrtno column is added only when absent, placed after mtno, as
                        ' varchar(15) with an empty default.
                        If i = 0 Then
                            ra = talderexDB.addToList("ALTER `" & dr1(2) & "` - mbrtno", _
                                                 "ALTER TABLE " & dbsOf & ".`" & dr1(2) & "` " & _
                                                 "ADD COLUMN `mbrtno` varchar(15) NOT NULL DEFAULT '' AFTER `mtno`")
                        End If
                        'INDEX MBRTNO
                        i = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.STATISTICS " & _
                                                           "WHERE TABLE_SCHEMA = '" & dbsOf & "' AND " & _
                                                           "TABLE_NAME = '" & dr1(2) & "' AND " & _
                                                           "COLUMN_NAME = 'mbrtno'", False)
                        ' If any index already covers mbrtno, the backfill and index creation are
                        ' both skipped. A rerun therefore does not renumber the table.
                        If i > 0 Then
                        Else
                            For Each dr As DataRow In dt1.Rows
                                ' dr2 holds the fldgroup codes that belong to this branch. They
                                ' are joined as "'a', 'b'" after the trailing ", " is cut, forming
                                ' the IN list that matches characters 3–4 of mtno.
                                dr2 = dt2.Select("fldtype = '" & dr("branchId").ToString & "'", "fldgroup")
                                brids = String.Empty

                                For Each dr3 As DataRow In dr2
                                    brids &= "'" & dr3("fldgroup") & "', "
                                Next
                                If Not brids = String.Empty Then brids = brids.Remove(brids.Length - 2, 2)
                                partDT = talderexDbsTool.GetListTable("SELECT PARTITION_NAME, PARTITION_DESCRIPTION " & _
                                                                 "FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & dbsOf & "' " & _
                                                                 "AND TABLE_NAME = '" & dr1.Item(2) & "' " & _
                                                                 "AND partition_name IS NOT NULL " & _
                                                                 "ORDER BY PARTITION_ORDINAL_POSITION", 1, False)

                                ' Partitioned tables are numbered one partition at a time, in
                                ' partition order.
                                If (Not partDT Is Nothing AndAlso partDT.Rows.Count > 0) Then
                                    For Each dr4 As DataRow In partDT.Rows
                                        ' Before each partition, @x is set to the highest counter
                                        ' already stored for this branch. mbrtno is laid out as
                                        ' prefix (1–2), branch (3–6), "-" (7) and counter (8–15).
                                        ' The counter is zero-padded to a fixed width, so the text
                                        ' MAX compares numerically, and numbering continues across
                                        ' partitions.
                                        ra = talderexDB.addToList("GET @x - " & dr1.Item(2) & " - " & dr4.Item("PARTITION_NAME"), _
                                                             "SELECT COALESCE(MAX(SUBSTRING(`mbrtno`, 8)), 0) INTO @x " & _
                                                             "FROM `" & dbsOf & "`.`" & dr1.Item(2) & "` " & _
                                                             "WHERE SUBSTRING(`mbrtno`, 3, 4) = '" & dr("branchId").ToString & "'")

                                        ' Worked example: with mtno starting "AB", branch "0001"
                                        ' and @x at 41, a matching row gets "AB0001-00000042", 15
                                        ' characters, which fits the varchar(15) column. ORDER BY
                                        ' update_flag fixes which rows receive the lower numbers.
                                        ra = talderexDB.addToList("UPDATE `mbrtno` - " & dr1.Item(2) & " - " & dr4.Item("PARTITION_NAME"), _
                                                             "UPDATE `" & dbsOf & "`.`" & dr1.Item(2) & "` PARTITION (`" & dr4.Item("PARTITION_NAME") & "`) SET " & _
                                                             "`mbrtno` = CONCAT(SUBSTRING(`mtno`, 1, 2), '" & dr("branchId").ToString & "-', LPAD((@x:=@x+1), 8, '0')) " & _
                                                             "WHERE SUBSTRING(mtno, 3, 2) IN (" & brids & ") " & _
                                                             "ORDER BY update_flag ASC")
                                    Next
                                Else
                                    ' Without partitions, @x restarts at 0 for each branch, so
                                    ' each branch's numbers begin at 00000001.
                                    ra = talderexDB.addToList("SET @x - " & dr1.Item(2), _
                                                         "SET @x = 0")
                                    ra = talderexDB.addToList("UPDATE `mbrtno` - " & dr1.Item(2), _
                                                         "UPDATE `" & dbsOf & "`.`" & dr1.Item(2) & "` SET " & _
                                                         "`mbrtno` = CONCAT(SUBSTRING(`mtno`, 1, 2), '" & dr("branchId").ToString & "-', LPAD((@x:=@x+1), 8, '0')) " & _
                                                         "WHERE SUBSTRING(mtno, 3, 2) IN (" & brids & ") " & _
                                                         "ORDER BY update_flag ASC")
                                End If
                            Next
                            ' The index is added after every branch is filled. Pairing mbrtno with
                            ' mdate means a number may repeat only under a different mdate.
                            ra = talderexDB.addToList("ALTER `" & dr1.Item(2) & "` - mbrtno - INDEX", _
                                                           "ALTER TABLE " & dbsOf & ".`" & dr1.Item(2) & "` " & _
                                                           "ADD UNIQUE INDEX `mbrtno_UNIQUE` (`mbrtno` ASC, `mdate` ASC)")
                        End If
                    End If
                Next
            End If
            talderexDB.pb1.Value = 0
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Only the listed version key does anything; any other key leaves the svc database untouched.
    ''' </summary>
    Private Sub svc_structure(ByVal ipVersionOf As String)
        Try
            Select Case ipVersionOf
                Case "02_20220201"
                    svc_02_20220201()
            End Select
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    Private Sub svc_02_20220201()
        Try
            Dim dbs As String = talderexGV.talderexDatabaseName("svc", False, "")

            ' The mstatus column is added with 'Active' as its default, so existing rows receive
            ' that value. mbrtnoUpdate and charFieldUpdate then run on the same database in that
            ' order.
            ra = talderexDB.addToList("ALTER `svc_J5_jobtype` - mstatus", _
                                 "ALTER TABLE " & dbs & ".`svc_J5_jobtype` " & _
                                 "ADD COLUMN `mstatus` varchar(8) NOT NULL DEFAULT 'Active' " & _
                                 "AFTER `mcounter`")
            mbrtnoUpdate(dbs)
            charFieldUpdate(dbs)
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Has no changes for any version key. The empty Try keeps the same shape as the other
    ''' *_structure methods.
    ''' </summary>
    Private Sub clc_structure(ByVal ipVersionOf As String)
        Try

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Has no changes for any version key.
    ''' </summary>
    Private Sub doc_structure(ByVal ipVersionOf As String)
        Try

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Has no changes for any version key.
    ''' </summary>
    Private Sub del_structure(ByVal ipVersionOf As String)
        Try

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Dispatches the listed version key to ctv_02_20220201; any other key does nothing.
    ''' </summary>
    Private Sub ctv_structure(ByVal ipVersionOf As String)
        Try
            Select Case ipVersionOf
                Case "02_20220201"
                    ctv_02_20220201()
            End Select
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    Private Sub ctv_02_20220201()
        Try
            Dim dbs As String = talderexGV.talderexDatabaseName("ctv", False, "")
            Dim charLength As String = String.Empty

            ' The mincharge ALTER is queued only when the stored length differs from "100", so a
            ' database already at VARCHAR(100) is not altered again.
            charLength = talderexDbsTool.talderexScalarQueryValue("SELECT CHARACTER_MAXIMUM_LENGTH FROM INFORMATION_SCHEMA.COLUMNS " & _
                                                        "WHERE TABLE_SCHEMA = '" & dbs & "' " & _
                                                        "AND TABLE_NAME = 'ctv_j7_contract_mst' " & _
                                                        "AND COLUMN_NAME = 'mincharge'", False)
            If Not charLength = "100" Then
                ra = talderexDB.addToList("ALTER `ctv_j7_contract_mst` - mincharge", _
                                     "ALTER TABLE `" & dbs & "`.`ctv_j7_contract_mst` " & _
                                     "CHANGE COLUMN `mincharge` `mincharge` VARCHAR(100) NOT NULL DEFAULT ''")
            End If

            ' The three new columns are queued without an existence check, each placed after the
            ' one before it.
            ra = talderexDB.addToList("ALTER `ctv_j7_contract_mst` - marea, mlocation, maddress", _
                                 "ALTER TABLE `" & dbs & "`.`ctv_j7_contract_mst` " & _
                                 "ADD COLUMN `marea` VARCHAR(50) NOT NULL DEFAULT '' AFTER `mgpslong`, " & _
                                 "ADD COLUMN `mlocation` VARCHAR(150) NOT NULL DEFAULT '' AFTER `marea`, " & _
                                 "ADD COLUMN `maddress` VARCHAR(250) NOT NULL DEFAULT '' AFTER `mlocation`")

            mbrtnoUpdate(dbs)
            charFieldUpdate(dbs)
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Has no changes for any version key.
    ''' </summary>
    Private Sub opt_structure(ByVal ipVersionOf As String)
        Try

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' charFieldUpdate runs on the rst database for every version key, while the dktno column and
    ''' its index are queued only for the listed key. mbrtnoUpdate is not called here.
    ''' </summary>
    Private Sub rst_structure(ByVal ipVersionOf As String)
        Try
            Dim dbs As String = talderexGV.talderexDatabaseName("rst", False, "")

            Select Case ipVersionOf
                Case "02_20220201"
                    ra = talderexDB.addToList("ALTER `rst_75_invoice_det` - `dktno`", _
                                         "ALTER TABLE " & dbs & ".`rst_75_invoice_det` " & _
                                         "ADD COLUMN `dktno` VARCHAR(20) NOT NULL DEFAULT '' " & _
                                         "AFTER `dsno`, " & _
                                         "ADD INDEX `ind_dktno` (`dktno` ASC)")
            End Select

            charFieldUpdate(dbs)
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Has no changes for any version key.
    ''' </summary>
    Private Sub srl_structure(ByVal ipVersionOf As String)
        Try

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Has no changes for any version key.
    ''' </summary>
    Private Sub cnt_structure(ByVal ipVersionOf As String)
        Try

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Has no changes for any version key.
    ''' </summary>
    Private Sub tpt_structure(ByVal ipVersionOf As String)
        Try

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Dispatches the listed version key to txt_02_20220201; any other key does nothing.
    ''' </summary>
    Private Sub txt_structure(ByVal ipVersionOf As String)
        Try
            Select Case ipVersionOf
                Case "02_20220201"
                    txt_02_20220201()
            End Select
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

End Class
