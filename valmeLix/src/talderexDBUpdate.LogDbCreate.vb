' A link on this form creates log databases in two clicks. The first click only fills an empty
' name box with a generated name. The next click builds an ordered array of database names, picked
' by the current version code, and passes it with the chosen name to
' galreniaDatabaseLog.logDBCreate. Progress goes to the "rtbLog" box through rtbWrite and to pb1.
' Company id, version name and database names all come from shared dictionaries.
Imports renriZa.renriZaVariables

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles clicks on lnklblLogCreateDb_Font_7. Any exception raised while the list is built or
    ''' the databases are created goes to talderexErrorHandler.
    ''' </summary>
    Private Sub lnklblLogCreateDb_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblLogCreateDb_Font_7.LinkClicked

        Try

            ' Keeps only the part of the sender's name before the first underscore, so
            ' "lnklblLogCreateDb_Font_7" is stored as "lnklblLogCreateDb".
            Me.linkClickedStr = DirectCast(sender, LinkLabel).Name.Split("_"c)(0)

            ' An empty name box never triggers creation. The handler only proposes a name, and the
            ' user must click again to create the databases.
            If Me.tbLogDBName.TextLength <= 0 Then

                ' Gives a name such as "log_" plus the company id, an underscore and a 14-digit
                ' local timestamp from year to second. Two clicks within the same second would
                ' yield the same name.
                Me.tbLogDBName.Text = "log_" & talderexGV.galreniaDictionary("companyId") & "_" & Now.ToString("yyyyMMddHHmmss")

            Else

                Call rtbWrite(Me.tbLogDBName.Text, False, True, "rtbLog")
                Call rtbWrite("..........", False, True, "rtbLog")

                ' Starts as an empty array whose UBound is -1. Each "ReDim Preserve ... UBound +
                ' 1" below grows it by one slot and fills the new last slot, so names keep the
                ' order they are added.
                Dim talderexDB() As String = {}

                ' The bar has a single step. It stays at 0 until logDBCreate returns, then moves
                ' to 1.
                Me.pb1.Value = 0
                Me.pb1.Maximum = 1

                'Create Log DBs
                'def
                ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                ' "def" is added for every version code and is always the first entry.
                talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("def")

                'acc, mst, mjl
                Select Case galreniaDictionary("versionName")

                    ' acc, mst and mjl are added together for these codes. Any other code gets
                    ' none of the three.
                    Case "MF", "OP", "PT", "RT", "SR", "ST", "SV", "TL", "TR", "TS", "TT", "TX", "ZB", "XX"
                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("acc")

                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("mst")

                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("mjl")
                End Select

                'prd, trd
                Select Case galreniaDictionary("versionName")

                    ' This set is smaller than the one above: ST, TL and TS get acc, mst and mjl
                    ' but not prd and trd.
                    Case "MF", "OP", "PT", "RT", "SR", "SV", "TR", "TT", "TX", "ZB", "XX"
                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("prd")

                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("trd")
                End Select

                'svc
                Select Case galreniaDictionary("versionName")

                    ' Only the first matching Case runs. Most codes add at most one more name
                    ' here. "XX" adds twelve. For example, "OP" ends with def, acc, mst, mjl, prd,
                    ' trd, opt, which is seven names. "AM" ends with def and svc. A code listed
                    ' nowhere ends with def alone.
                    Case "AM", "SV"
                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("svc")

                    ' "CC" and "XX" both add the "clc" entry.
                    Case "CC"
                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("clc")

                    Case "DC"
                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("doc")

                    Case "DN"
                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("del")

                    Case "MC"
                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("ctv")

                    Case "OP"
                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("opt")

                    Case "RT"
                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("rst")

                    Case "SR"
                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("srl")

                    Case "TL"
                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("cnt")

                    Case "TT"
                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("tpt")

                    Case "TX"
                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("txt")

                    Case "ZB"
                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("13616")

                    Case "XX"
                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("clc")

                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("cnt")

                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("ctv")

                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("doc")

                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("del")

                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("opt")

                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("rst")

                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("srl")

                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("svc")

                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("tpt")

                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("txt")

                        ReDim Preserve talderexDB(UBound(talderexDB) + 1)
                        talderexDB(UBound(talderexDB)) = talderexGV.talderexDatabaseName("13616")

                End Select

                ' A new galreniaDatabaseLog is made for this single call. It receives the name
                ' from the box exactly as typed or generated, the ordered array, and three fixed
                ' flags.
                With New galreniaDatabaseLog()
                    .logDBCreate(Me.tbLogDBName.Text, talderexDB, True, False, False)
                End With

                ' These lines are reached only when logDBCreate returns without throwing. On an
                ' exception, the Catch skips them, so "Created!" is not written and the bar stays
                ' at 0.
                Call rtbWrite("Created!", True, True, "rtbLog")

                Me.pb1.Value = 1

            End If

        Catch ex As Exception
            Call talderexErrorHandler(ex)
        Finally

        End Try

    End Sub

End Class
