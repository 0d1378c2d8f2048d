' Removes orphaned rows from the application's databases when the refresh link is clicked. The
' handler sets up the job from the link's name and resolves the edition through defVariables. It
' then runs a series of "delete ... where column not in (select id ...)" statements through
' talderexExecuteSQL, taking each table name from a dlistInfoplus lookup. The version name in
' galreniaDictionary decides which groups run: debtor and creditor features, then product details,
' features, barcodes and part numbers, then employee links for ST. The work-unit passes run for
' every version. pdbMainName is reassigned between groups, so the database a later statement
' targets depends on the blocks that ran before it.
#Region "Imports"

Imports renriZa
Imports renriZa.renriZaVariables

#End Region

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

#Region "Variables"
#End Region


#Region "Database Update"
    'Remove Invalid Records
    Private Sub lnklblRefresh_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblRefresh_Font_7.LinkClicked
        Try
            ' Only the text before the first "_" is kept, so a control named lnklblRefresh_Font_7
            ' yields "lnklblRefresh". A name without "_" is kept whole.
            linkClickedStr = (DirectCast(sender, LinkLabel).Name.Split("_"))(0)
            Call tcSet(linkClickedStr)
            ' Resolves the edition (for SC, the client's from the activation file) as the other jobs do.
            If Not defVariables() Then Exit Try

            ' pdbMainName is reused across all the blocks below, while pdbPrdtName is only set
            ' just before the ctno pass.
            Dim pdbMainName As String = String.Empty
            Dim pdbPrdtName As String = String.Empty

            ' This Select matches the version name exactly, so a differently cased value falls
            ' through every case list here.
            Select Case galreniaDictionary.Item("versionName")
                Case "AM", "MC", "MF", "OP", "PT", "RT", "SR", "ST", "SV", "TL", "TR", "TS", "TT", "TX", "ZB", "XX"
                    pdbMainName = talderexGV.talderexDatabaseName("mst")
                    ' Each feature row whose debtor id no longer appears in the "01" master table
                    ' is deleted. Under standard SQL, a NULL in the subquery makes NOT IN match
                    ' nothing, and rows with a NULL id are kept.
                    ra = talderexDbsTool.talderexExecuteSQL("delete from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "01", "", "TableFeature") & " " & _
                                                  "where fldftrdebtorid not in " & _
                                                  "(select flddebtorid from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "01", "", "TableMaster") & ")")
                    ' This is the same orphan check for code "02", matching creditor ids against
                    ' that master's ids.
                    ra = talderexDbsTool.talderexExecuteSQL("delete from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "02", "", "TableFeature") & " " & _
                                                  "where fldftrcreditorid not in " & _
                                                  "(select fldcreditorid from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "02", "", "TableMaster") & ")")
            End Select

            Select Case galreniaDictionary.Item("versionName")
                Case "AM", "MF", "OP", "PT", "RT", "SR", "SV", "TR", "TT", "TX", "ZB", "XX"
                    ' From here on pdbMainName names the product database. For MC, ST, TL and
                    ' TS it keeps the main database from the block above until the work units.
                    pdbMainName = talderexGV.talderexDatabaseName("prd")
                    ' Product detail rows are dropped when their unit product id is missing from
                    ' the "05" master table in the product database.
                    ra = talderexDbsTool.talderexExecuteSQL("delete from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "05", "", "TableDetail") & " " & _
                                                  "where fldunitproductid not in " & _
                                                  "(select fldproductid from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "05", "", "TableMaster") & ")")
                    ' Product feature rows are pruned against the same "05" master ids.
                    ra = talderexDbsTool.talderexExecuteSQL("delete from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "05", "", "TableFeature") & " " & _
                                                  "where fldftrproductid not in " & _
                                                  "(select fldproductid from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "05", "", "TableMaster") & ")")

                    ' The barcode table is only touched when the client's inventory "Barcode"
                    ' entry returns exactly "ENABLE". Any other value, including an empty one,
                    ' skips it.
                    If talderexGV.talderexListObject(dlistClient, "=", "Value", "Inventory", "", "", "", "Barcode") = "ENABLE" Then
                        ra = talderexDbsTool.talderexExecuteSQL("delete from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "05", "", "TableBarcode") & " " & _
                                                      "where fldbcodeproductid not in " & _
                                                      "(select fldproductid from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "05", "", "TableMaster") & ")")
                    End If

                    ' Part-number rows are pruned under the same rule, driven by the "PartNumber"
                    ' entry.
                    If talderexGV.talderexListObject(dlistClient, "=", "Value", "Inventory", "", "", "", "PartNumber") = "ENABLE" Then
                        ra = talderexDbsTool.talderexExecuteSQL("delete from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "05", "", "TablePartno") & " " & _
                                                      "where fldpartnoproductid not in " & _
                                                      "(select fldproductid from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "05", "", "TableMaster") & ")")
                    End If
            End Select

            Select Case galreniaDictionary.Item("versionName")
                ' For ST, pdbMainName still holds the "mst" database, because ST is absent from
                ' the product block.
                Case "ST"
                    'Employee ID
                    'Employee Under Sales Check Record
                    ra = talderexDbsTool.talderexExecuteSQL("delete from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster") & " " & _
                                                  "where fldeduemplid not in " & _
                                                  "(select fldemployeeid from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster") & ")")
                    ' This second employee pass checks the fldexpemplid column against the same
                    ' employee id list.
                    ra = talderexDbsTool.talderexExecuteSQL("delete from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster") & " " & _
                                                  "where fldexpemplid not in " & _
                                                  "(select fldemployeeid from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster") & ")")
                    ' This third employee pass checks flddocemplid.
                    ra = talderexDbsTool.talderexExecuteSQL("delete from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster") & " " & _
                                                  "where flddocemplid not in " & _
                                                  "(select fldemployeeid from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster") & ")")
            End Select

            ' The work units are read in the database of their table name's prefix (prd).
            pdbMainName = talderexGV.talderexDatabaseName(talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster").Split("_")(0))
            'Work Unit
            ra = talderexDbsTool.talderexExecuteSQL("delete from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster") & " where ftno not in " & _
                                          "(select mtno from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster") & ")")
            ' The work-unit passes run in this order (ftno, ttno, dtno, jtno). Each one deletes
            ' rows whose column value has no matching mtno in the same table.
            ra = talderexDbsTool.talderexExecuteSQL("delete from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster") & " where ttno not in " & _
                                          "(select mtno from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster") & ")")
            ra = talderexDbsTool.talderexExecuteSQL("delete from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster") & " where dtno not in " & _
                                          "(select mtno from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster") & ")")
            ra = talderexDbsTool.talderexExecuteSQL("delete from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster") & " where jtno not in " & _
                                    "(select mtno from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster") & ")")

            ' The version is lowercased before comparing, so "SR", "Sr" and "sr" all take this
            ' branch, unlike the exact Select Case matches above.
            Dim isSRMod As String = galreniaDictionary.Item("versionName").ToLower
            If isSRMod = "SR".ToLower Then
                ' The database is picked from the table name's text before its first "_". For
                ' example, "abc_def" gives talderexDatabaseName("abc"). Rows there are checked against
                ' mtno in pdbMainName, set from the same prefix before the work units.
                Dim pdbPrdtName_SRMod As String = talderexGV.talderexDatabaseName(talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster").Split("_")(0))
                ra = talderexDbsTool.talderexExecuteSQL("delete from " & pdbPrdtName_SRMod & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster") & " where dtno not in " & _
                                        "(select mtno from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster") & ")")
            End If

            ' pdbPrdtName comes from the same prefix expression that set pdbMainName before the
            ' work units.
            pdbPrdtName = talderexGV.talderexDatabaseName(talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster").Split("_")(0))
            ' ctno rows are deleted from the table in pdbPrdtName, checked against mtno values
            ' read through pdbMainName.
            ra = talderexDbsTool.talderexExecuteSQL("delete from " & pdbPrdtName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster") & " where ctno not in " & _
                                          "(select mtno from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster") & ")")
            ' This dtno pass runs after the ctno deletion, against the table in pdbMainName.
            ra = talderexDbsTool.talderexExecuteSQL("delete from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster") & " where dtno not in " & _
                                          "(select mtno from " & pdbMainName & "." & talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "00", "", "TableMaster") & ")")
        Catch ex As Exception
            ' Any exception thrown in the Try ends the remaining deletes and is handed to
            ' talderexErrorHandler. Statements that already ran are not rolled back by this
            ' method.
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
#End Region

End Class
