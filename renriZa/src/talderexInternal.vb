' Looks up a definition row by the first five characters of a product number and, for type "0010",
' shows the Windows Forms grid error dialog with texts from the list settings. The table name and
' both dialog texts come from talderexListObject lookups, and the query goes through
' talderexDatabaseTools. The Boolean result tells whether the user confirmed that dialog with OK.
Imports System.Windows.Forms
Imports MySql.Data.MySqlClient
Imports System.Reflection


Public Class talderexInternal
    Dim talderexGV As renriZaVariables = New renriZaVariables
    Public Function internalExecute(ByVal prodNo As String) As Boolean
        Dim talderexDbTool As New talderexDatabaseTools
        internalExecute = False

        Try
            Dim idx As Integer = 0
            Dim dataTbl As DataTable = New DataTable
            Dim sqlStr As String
            Dim strMsg() As String

            sqlStr = talderexGV.talderexDatabaseName("talderex", False, "") & "." & talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0000", "Internal", "TableSettings", "", "")
            ' Only the first five characters form the key, so "ABCDE123" matches defid 'ABCDE'; a
            ' prodNo shorter than five characters makes Substring throw, the Catch hands it to
            ' talderexErrorHandler and the result stays False.
            dataTbl = talderexDbTool.GetListTable("SELECT * FROM " & sqlStr & " WHERE defid = '" & MySqlHelper.EscapeString(prodNo.Substring(0, 5)) & "'", 1, False)
            If dataTbl.Rows.Count > 0 Then
                ' Only row 0 is read; types "0001" and "0009" match but do nothing, so they return
                ' False just like an unknown type.
                Select Case dataTbl.Rows(0)("deftype").ToString.ToLower
                    Case "0001".ToLower
                    Case "0010".ToLower
                        Dim msg() As String = Nothing
                        Dim errMsg As String = String.Empty
                        ' The dialog type is found by name in the Windows Forms assembly and built
                        ' with a new PropertyGrid; because instance is declared Object, Text and
                        ' ShowDialog are late-bound calls.
                        Dim type As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.PropertyGridInternal.GridErrorDlg")

                        Dim instance As [Object] = Activator.CreateInstance(type, New [Object]() {New PropertyGrid()})
                        instance.Text = renriZaVariables.galreniaDictionary.Item("messageTitle")

                        ' The description is split on underscores and each piece put on its own
                        ' line, so "Stock low_Reorder" becomes two lines, followed by the error
                        ' code.
                        msg = talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Description", "0000", "Internal", "", "", dataTbl.Rows(0)("defdescription").ToString).ToString.Split("_"c)
                        For idx = 0 To msg.Count - 1
                            errMsg &= vbCrLf & msg(idx)
                        Next
                        errMsg &= vbCrLf & vbCrLf & "Error Code : " & dataTbl.Rows(0)("defdescription").ToString
                        type.GetProperty("Details").SetValue(instance, errMsg, Nothing)

                        ' The Message text is built the same way but from the "Error" group's
                        ' Value instead of the "Internal" Description.
                        strMsg = talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0000", "Error", "", "", dataTbl.Rows(0)("defdescription").ToString).ToString.Split("_"c)
                        errMsg = String.Empty
                        For idx = 0 To strMsg.Count - 1
                            errMsg &= vbCrLf & strMsg(idx)
                        Next
                        errMsg &= vbCrLf & vbCrLf & "An error log has been created. Please click OK to save the log file"
                        type.GetProperty("Message").SetValue(instance, errMsg, Nothing)

                        ' Only OK sets True; Cancel or any other result leaves False.
                        Dim dlg As DialogResult = CType(instance.ShowDialog(), DialogResult)
                        Select Case dlg
                            Case DialogResult.OK
                                internalExecute = True
                            Case DialogResult.Cancel

                        End Select
                    Case "0009".ToLower

                End Select
            End If
            Return internalExecute
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Function
End Class
