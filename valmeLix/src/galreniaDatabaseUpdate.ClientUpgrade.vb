' Upgrades a client's MySQL schema for one version step and routes version strings to their
' upgrade routines. client_02_20220201 reads the range partition layout of the acc payment voucher
' master table and rebuilds it as a PARTITION clause. It then creates the client's custom job card
' table and applies that same layout to it. Finally it adds the mbrtno column to the trd sales
' invoice master for clients listed under Consolidated Invoice in the administrator settings. Each
' change is guarded by an INFORMATION_SCHEMA check or IF NOT EXISTS, so a repeated run skips work
' already done.
Option Strict Off

Imports VB = Microsoft.VisualBasic
Imports MySql.Data.MySqlClient
Imports talderex = renriZa.renriZaVariables
Imports ic = vallaDex.talderexCPanelVariables
Imports ip = renriZa.talderexPrintTools
Imports iSM = vallaDex.galreniaSystemManager
Imports iWin = System.Windows

Partial Public Class galreniaDatabaseUpdate

#Region "PRIVATE VARIABLES & PROPERTIES"

#End Region

#Region "ACCOUNTS"

    Private Sub client_02_20220201()
        Try
            Dim talderexDBName As String = talderexGV.talderexDatabaseName("acc", False, "")
            Dim lCnt As Integer = 0
            Dim iCnt As Integer = 0

            ' Rows come back in ordinal order so the rebuilt clause keeps the bounds ascending,
            ' which RANGE partitioning requires.
            Dim partitions As DataTable = talderexDbsTool.GetListTable("SELECT PARTITION_NAME, PARTITION_DESCRIPTION FROM INFORMATION_SCHEMA.PARTITIONS " +
                                                                  "WHERE TABLE_SCHEMA = '" & MySqlHelper.EscapeString(talderexGV.talderexDatabaseName("acc", False, "")) & "' " +
                                                                  "AND TABLE_NAME = 'acc_40_paymentvoucher_mst' AND partition_name IS NOT NULL " +
                                                                  "ORDER BY PARTITION_ORDINAL_POSITION", 1, False)

            Dim partition As String = String.Empty
            If Not partitions Is Nothing AndAlso partitions.Rows.Count > 0 Then
                For Each dRow As DataRow In partitions.Rows
                    ' Every bound except MAXVALUE gets a trailing comma; one left after the last
                    ' bound is trimmed once the loop ends.
                    partition &= "PARTITION " & dRow("PARTITION_NAME") & " VALUES LESS THAN "
                    ' The comparison ignores case, so a MAXVALUE bound is always written bare,
                    ' without the parentheses that numeric bounds get.
                    Dim desc As String = dRow("PARTITION_DESCRIPTION").ToString.ToLower
                    If (desc = "MAXVALUE".ToLower) Then
                        partition &= dRow("PARTITION_DESCRIPTION")
                    Else
                        partition &= "(" & dRow("PARTITION_DESCRIPTION") & "), "
                    End If
                Next
                ' For example, rows p1 with bound 738000 and pmax with MAXVALUE give "PARTITION p1
                ' VALUES LESS THAN (738000), PARTITION pmax VALUES LESS THAN MAXVALUE".
                partition = partition.TrimEnd(","c, " "c)
            Else
                ' Used when the table has no partitions or the query returns Nothing: one
                ' partition for dates before 2020-01-01 and one catch-all partition.
                partition &= "PARTITION popening VALUES LESS THAN (to_days('2020-01-01')),  "
                partition &= "PARTITION pcurrent VALUES LESS THAN MAXVALUE"
            End If

            Dim jobCardFieldsGroup As String = String.Empty
            Dim talderexFile As List(Of renriZa.talderexRAFiles) = Nothing
            ' The first lookup gives a group key from dlistRalviria. The second filters
            ' dlistClient by that key and the current client name.
            jobCardFieldsGroup = talderexGV.talderexListObject(talderex.dlistRalviria, "=", "Value", "97", "", "CustomFields", "", "")
            talderexFile = talderexGV.talderexListObject(talderex.dlistClient, "=", "List", jobCardFieldsGroup, "", "", talderex.galreniaDictionary("clientName"), "")
            If talderexFile.Count > 0 Then

                ' Only the first matching entry's fldDescription decides the table, compared
                ' without regard to case. Any other description matches no Case, so no job card
                ' table is created.
                Select Case talderexFile(0).fldDescription.ToLower

                    Case "cst_97_jobcard_00000".ToLower

                        ra = talderexDB("CREATE `cst_97_jobcard_00000`", "CREATE TABLE IF NOT EXISTS " & talderexGV.talderexDatabaseName("cst", False, "") & ".`cst_97_jobcard_00000` ( `dautono` int(10) unsigned NOT NULL DEFAULT 1, `ctno` VARCHAR(15) NOT NULL DEFAULT '9750-00000001', `cdate` date NOT NULL DEFAULT '2000-01-01', `jnote1` VARCHAR(100) NOT NULL DEFAULT '', `jnote2` VARCHAR(100) NOT NULL DEFAULT '', `jnote3` VARCHAR(100) NOT NULL DEFAULT '', `jnote4` VARCHAR(100) NOT NULL DEFAULT '', `jnote5` VARCHAR(100) NOT NULL DEFAULT '', `jnote` VARCHAR(100) NOT NULL DEFAULT '', `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, PRIMARY KEY (`ctno`, `cdate`) )  ENGINE=INNODB DEFAULT CHARSET=UTF8")
                        ' A zero count means the table exists but is not partitioned yet, so the
                        ' ALTER below runs at most once per table.
                        lCnt = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & MySqlHelper.EscapeString(talderexGV.talderexDatabaseName("cst", False, "")) & "' " &
                                                 "AND TABLE_NAME = 'cst_97_jobcard_00000' AND partition_name IS NOT NULL " &
                                                 "ORDER BY PARTITION_ORDINAL_POSITION DESC", False)
                        ' The table is partitioned on to_days(cdate) with the bounds taken from
                        ' the payment voucher table. cdate is part of the primary key, as MySQL
                        ' requires for a partitioning column.
                        If lCnt = 0 Then ra = talderexDB("ALTER `cst_97_jobcard_00000` - partition",
                            "ALTER TABLE `" & talderexGV.talderexDatabaseName("cst", False, "") & "`.`cst_97_jobcard_00000` PARTITION BY RANGE (to_days(cdate)) (" & partition & ")")

                    Case "cst_97_jobcard_13510".ToLower

                        ' Same steps as the 00000 layout, but this table has indexed type, brand,
                        ' model and year columns.
                        ra = talderexDB("CREATE `cst_97_jobcard_13510`", "CREATE TABLE IF NOT EXISTS " & talderexGV.talderexDatabaseName("cst", False, "") & ".`cst_97_jobcard_13510` ( `dautono` int(10) unsigned NOT NULL DEFAULT 1, `ctno` char(15) NOT NULL DEFAULT '9750-00000001', `cdate` date NOT NULL DEFAULT '2000-01-01', `jtype` char(12) NOT NULL DEFAULT '', `jbrand` varchar(500) NOT NULL DEFAULT '', `jmodel` char(50) NOT NULL DEFAULT '', `jyear` char(50) NOT NULL DEFAULT '', `jnote` varchar(100) NOT NULL DEFAULT '', `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, PRIMARY KEY (`ctno`, `cdate`), KEY `ind_jtype` (`jtype`) USING BTREE, KEY `ind_jbrand` (`jbrand`) USING BTREE, KEY `ind_jmodel` (`jmodel`) USING BTREE, KEY `ind_jyear` (`jyear`) USING BTREE )  ENGINE=INNODB DEFAULT CHARSET=UTF8")
                        lCnt = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & MySqlHelper.EscapeString(talderexGV.talderexDatabaseName("cst", False, "")) & "' " &
                                                 "AND TABLE_NAME = 'cst_97_jobcard_13510' AND partition_name IS NOT NULL " &
                                                 "ORDER BY PARTITION_ORDINAL_POSITION DESC", False)
                        If lCnt = 0 Then ra = talderexDB("ALTER `cst_97_jobcard_13510` - partition",
                            "ALTER TABLE `" & talderexGV.talderexDatabaseName("cst", False, "") & "`.`cst_97_jobcard_13510` PARTITION BY RANGE (to_days(cdate)) (" & partition & ")")

                End Select

            End If

            ' The administrator settings are read from a file. The entry whose Description is
            ' Consolidated Invoice holds a comma-separated list of client names.
            Dim adminSettingsFile As String = talderexGV.talderexFileName("UserAdministrator", 1, 2, "", "")
            Dim adminSettings As New List(Of renriZa.talderexRAFiles)

            adminSettings = renriZa.talderexRAFiles.talderexStreamRead(adminSettingsFile)
            Dim trdDatabaseName As String = talderexGV.talderexDatabaseName("trd", False, "")

            Dim strid As String = talderexGV.talderexListObject(adminSettings, "=", "Description", "", "Consolidated Invoice", "", "", "Consolidated Invoice").ToString
            Dim clientname As String() = strid.Split(",")
            ' Names are trimmed and compared without regard to case, so the column is added only
            ' when the current client appears in that list.
            For Each bname As String In clientname
                If bname.Trim.ToLower = talderex.galreniaDictionary("clientName").ToLower Then
                    iCnt = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM  INFORMATION_SCHEMA.COLUMNS " +
                                                          "WHERE TABLE_SCHEMA = '" & MySqlHelper.EscapeString(trdDatabaseName) & "' " +
                                                          "AND TABLE_NAME = 'trd_B8_salesinvoice_mst' " +
                                                          "AND COLUMN_NAME = 'mbrtno'", False)

                    ' The column is placed after mtno. Its empty-string default lets existing rows
                    ' satisfy NOT NULL.
                    If iCnt = 0 Then ra = talderexDB("ALTER `trd_B8_salesinvoice_mst` - mbrtno",
                                "ALTER TABLE " + trdDatabaseName + ".`trd_B8_salesinvoice_mst` " +
                                "ADD COLUMN `mbrtno` varchar(15) NOT NULL DEFAULT '' AFTER `mtno`")

                    iCnt = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM  INFORMATION_SCHEMA.COLUMNS " +
                                                          "WHERE TABLE_SCHEMA = '" & MySqlHelper.EscapeString(trdDatabaseName) & "' " +
                                                          "AND TABLE_NAME = 'trd_B8_salesinvoice_mst' " +
                                                          "AND COLUMN_NAME = 'mbrtno'", False)
                End If

            Next
        Catch ex As Exception
            ' An exception stops the remaining steps and goes to the shared handler instead of
            ' propagating, so the caller carries on. Changes already applied stay, since MySQL
            ' commits DDL as it runs.
            talderex.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on the version string. A version with no Case does nothing.
    ''' </summary>
    Private Sub acc_structure(ipVersionOf As String)
        Try
            Select Case ipVersionOf
                Case "02_20220201" : Call acc_02_20220201()
            End Select
        Catch ex As Exception
            talderex.talderexErrorHandler(ex)
        End Try
    End Sub

#End Region

End Class
