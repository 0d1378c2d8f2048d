' Upgrades the tailoring database schema. It reads the partition layout of an accounting table
' into a partition clause, falling back to a fixed layout when none is found. It then adds a
' `dexpl` column to two detail tables where the column is missing and fills it from the booking
' master. Finally it hands the schema name to mbrtnoUpdate and charFieldUpdate.
Imports System
Imports System.Data
Imports renriZa
Imports vallaDex
Imports MySql.Data.MySqlClient

Partial Public Class galreniaDatabaseUpdate

    ''' <summary>
    ''' Each column addition is guarded by an INFORMATION_SCHEMA count, so a rerun skips both ALTER
    ''' and UPDATE once dexpl exists; any exception goes to talderexErrorHandler and skips every
    ''' later step, leaving earlier changes in place.
    ''' </summary>
    Private Sub txt_02_20220201()
        Try
            Dim tailoringDbName As String
            Dim i, fnd As Integer
            Dim partList As String
            Dim partRows As DataTable
            Dim partRow As DataRow
            tailoringDbName = talderexGV.talderexDatabaseName("txt", False, "")

            i = 0
            fnd = 0

            ' Rows come back in partition ordinal order, so the built clause keeps the table's
            ' partition sequence.
            partRows = talderexDbsTool.GetListTable("SELECT PARTITION_NAME, PARTITION_DESCRIPTION " _
            & "FROM INFORMATION_SCHEMA.PARTITIONS " _
            & "WHERE TABLE_SCHEMA = '" & talderexGV.talderexDatabaseName("acc", False, "") & "' " _
            & "AND TABLE_NAME = 'acc_40_paymentvoucher_mst' " _
            & "AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION", 1, False)

            partList = String.Empty
            If partRows IsNot Nothing AndAlso partRows.Rows.Count > 0 Then
                For Each partRow In partRows.Rows
                    ' Example: rows (p1, 100) and (pmax, MAXVALUE) give "PARTITION p1 VALUES LESS
                    ' THAN (100), PARTITION pmax VALUES LESS THAN MAXVALUE".
                    partList &= "PARTITION " & partRow("PARTITION_NAME") & " VALUES LESS THAN "
                    ' MAXVALUE is matched case-insensitively and written without parentheses or a
                    ' trailing comma, as MySQL expects for that bound.
                    Select Case partRow("PARTITION_DESCRIPTION").ToString.ToLower
                        Case "MAXVALUE".ToLower
                            partList &= partRow("PARTITION_DESCRIPTION")
                        Case Else
                            partList &= "(" & partRow("PARTITION_DESCRIPTION") & "), "
                    End Select
                Next
                ' Strips the trailing ", " left when the last partition has a numeric bound.
                partList = partList.TrimEnd(","c, " "c)
            Else
                ' Used when the query returns nothing or the table has no partitions.
                partList &= "PARTITION popening VALUES LESS THAN (to_days('2020-01-01')),  "
                partList &= "PARTITION pcurrent VALUES LESS THAN MAXVALUE"
            End If

            ' COUNT(*) is 0 only when dexpl is absent from this table in the tailoringDbName schema.
            i = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) " _
                & "FROM  INFORMATION_SCHEMA.COLUMNS " _
                & "WHERE COLUMN_NAME = 'dexpl' " _
                & " AND TABLE_NAME = 'txt_91_master_det' " _
                & "AND TABLE_SCHEMA = '" & tailoringDbName & "'", False)
            If i = 0 Then
                ' NOT NULL DEFAULT '' gives every existing row an empty string before the backfill
                ' below.
                ra = talderexDB("ALTER `txt_91_master_det` - dexpl",
                "ALTER TABLE " & tailoringDbName & ".`txt_91_master_det` " _
                & "ADD COLUMN `dexpl` varchar(100) NOT NULL DEFAULT '' AFTER `dpname`")

                ' LEFT JOIN keeps detail rows without a booking; CONCAT yields NULL then, so
                ' IFNULL stores ''. Example: mino A1, mtno 7, dpname Shirt gives "A1 - 7 - Shirt".
                ra = talderexDB("UPDATE `txt_91_master_det` - dexpl",
                                  "UPDATE `" & tailoringDbName & "`.`txt_91_master_det` det " _
                                & " LEFT JOIN `" & tailoringDbName & "`.`txt_68_booking_mst` book " _
                                & "ON book.mtno = det.jtno " _
                                & "SET `dexpl` = IFNULL(CONCAT(book.mino, ' - ', book.mtno, ' - ', det.dpname), '')")
            End If

            ' Same guarded add-and-backfill as above, for the tailor detail table.
            i = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) " _
                & "FROM  INFORMATION_SCHEMA.COLUMNS " _
                & "WHERE COLUMN_NAME = 'dexpl' " _
                & " AND TABLE_NAME = 'txt_92_tailor_det' " _
                & "AND TABLE_SCHEMA = '" & tailoringDbName & "'", False)
            If i = 0 Then
                ra = talderexDB("ALTER `txt_92_tailor_det` - dexpl",
                "ALTER TABLE " & tailoringDbName & ".`txt_92_tailor_det` " _
                & "ADD COLUMN `dexpl` varchar(100) NOT NULL DEFAULT '' AFTER `dpname`")

                ra = talderexDB("UPDATE `txt_92_tailor_det` - dexpl",
                                  "UPDATE `" & tailoringDbName & "`.`txt_92_tailor_det` det " _
                                & " LEFT JOIN `" & tailoringDbName & "`.`txt_68_booking_mst` book " _
                                & "ON book.mtno = det.jtno " _
                                & "SET `dexpl` = IFNULL(CONCAT(book.mino, ' - ', book.mtno, ' - ', det.dpname), '')")
            End If

            ' Reached only when no earlier step threw.
            mbrtnoUpdate(tailoringDbName)
            charFieldUpdate(tailoringDbName)
        Catch ex As Exception : renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub _13616_structure(ipVersionOf As String)
        Try
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub


End Class
