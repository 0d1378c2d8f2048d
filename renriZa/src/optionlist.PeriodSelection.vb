' Sets a from/to date range when a period is picked in cmbPeriod, fills the fromDate and toDate
' pickers, and writes the range back into the fldValue cell of the grid's selected row as "from TO
' to". Each branch first checks fromDate's CustomFormat: with the time format, values keep hours,
' minutes and seconds, otherwise only the date is used. "Custom" reads the range from the cell's
' existing text, "Default" reads it from the shared defaults table, and the relative periods end
' now or today. Any other entry selects a whole calendar month. Any exception is passed to
' talderexErrorHandler.
Imports MySql.Data.MySqlClient
Imports System
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic

Partial Public Class optionlist
    Inherits System.Windows.Forms.UserControl

    Private Sub cmbPeriod_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbPeriod.SelectedIndexChanged
        Try
            Select Case Me.cmbPeriod.SelectedItem
                Case "Custom"
                    ' Needs a selected grid row, because SelectedRows(0) fails when no row is
                    ' selected.
                    Dim sourceText = Me.dgvCurrent(Me.dgvCurrent.Columns("fldValue").Index, Me.dgvCurrent.SelectedRows(0).Index).Value.ToString
                    If Me.fromDate.CustomFormat = "dd/MM/yyyy HH:mm:ss" Then
                        ' Expects "dd/MM/yyyy HH:mm:ss TO dd/MM/yyyy HH:mm:ss": the from part is
                        ' characters 0 to 18, " TO " is 19 to 22, and the to part starts at 23.
                        Me.fromDate.Value = CDate(sourceText.Substring(0, 19)).ToString("dd/MM/yyyy HH:mm:ss")
                        Me.toDate.Value = (CDate(sourceText.Substring(23, 19))).ToString("dd/MM/yyyy HH:mm:ss")
                    Else
                        ' Date-only text "dd/MM/yyyy TO dd/MM/yyyy" is 24 characters long, with
                        ' the to date at 14. Text longer than 25 still carries time parts, so its
                        ' to date starts at 23 and only the first 10 characters are taken.
                        If sourceText.Length > 25 Then
                            Me.fromDate.Value = CDate(sourceText.Substring(0, 10)).ToString("dd/MM/yyyy")
                            Me.toDate.Value = (CDate(sourceText.Substring(23, 10))).ToString("dd/MM/yyyy")
                        Else
                            Me.fromDate.Value = CDate(sourceText.Substring(0, 10)).ToString("dd/MM/yyyy")
                            Me.toDate.Value = (CDate(sourceText.Substring(14, 10))).ToString("dd/MM/yyyy")
                        End If
                    End If
                Case "Default"
                    ' Reads the value of the defaults row described as 'Default Period', which is
                    ' expected in the date-only layout with the to date at position 14.
                    Dim periodValue = CStr(renriZaVariables.defaultTbl.Select("flddescription = 'Default Period'").FirstOrDefault()("fldvalue"))
                    Me.fromDate.Text = CDate(periodValue.Substring(0, 10)).Date
                    Me.toDate.Text = CDate(periodValue.Substring(14, 10)).Date
                Case "Today"
                    If Me.fromDate.CustomFormat = "dd/MM/yyyy HH:mm:ss" Then
                        Me.fromDate.Text = DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss")
                        Me.toDate.Text = DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss")
                    Else
                        Me.fromDate.Text = Today.Date
                        Me.toDate.Text = Today.Date
                    End If
                Case "Week"
                    If Me.fromDate.CustomFormat = "dd/MM/yyyy HH:mm:ss" Then
                        ' Going back one week and then forward one day gives a seven-day span that
                        ' includes today; if today is a Wednesday, the range starts on the
                        ' Thursday before.
                        Me.fromDate.Text = DateAdd(DateInterval.WeekOfYear, -1, DateTime.Now).AddDays(1).ToString("dd/MM/yyyy HH:mm:ss")
                        Me.toDate.Text = DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss")
                    Else
                        Me.fromDate.Text = DateAdd(DateInterval.WeekOfYear, -1, Today).AddDays(1)
                        Me.toDate.Text = Today.Date
                    End If
                Case "Month"
                    If Me.fromDate.CustomFormat = "dd/MM/yyyy HH:mm:ss" Then
                        ' Same pattern for a month: the range starts the day after the same date
                        ' last month.
                        Me.fromDate.Text = DateAdd(DateInterval.Month, -1, DateTime.Now).AddDays(1).ToString("dd/MM/yyyy HH:mm:ss")
                        Me.toDate.Text = DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss")
                    Else
                        Me.fromDate.Text = DateAdd(DateInterval.Month, -1, Today).AddDays(1)
                        Me.toDate.Text = Today.Date
                    End If
                Case "Year"
                    If Me.fromDate.CustomFormat = "dd/MM/yyyy HH:mm:ss" Then
                        Me.fromDate.Text = DateAdd(DateInterval.Year, -1, DateTime.Now).AddDays(1).ToString("dd/MM/yyyy HH:mm:ss")
                        Me.toDate.Text = DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss")
                    Else
                        Me.fromDate.Text = DateAdd(DateInterval.Year, -1, Today).AddDays(1)
                        Me.toDate.Text = Today.Date
                    End If
                Case Else

                    ' here is where we work out the date to be set from April

                    Dim selval As Integer = Me.cmbPeriod.SelectedIndex - 4
                    ' Example: index 8 gives selval 4 (April); if today is in February, 2 < 4, so
                    ' April of the previous year is used.
                    Dim selyear As Integer = Today.Year
                    If Today().Month < selval Then selyear = selyear - 1

                    If Me.fromDate.CustomFormat = "dd/MM/yyyy HH:mm:ss" Then
                        Me.fromDate.Text = DateSerial(selyear, selval, 1).ToString("dd/MM/yyyy HH:mm:ss")
                        ' DaysInMonth gives the month's last day, such as 30 for April, so the
                        ' range covers the whole month.
                        Me.toDate.Text = DateSerial(selyear, selval, Date.DaysInMonth(selyear, selval)).ToString("dd/MM/yyyy HH:mm:ss")
                    Else
                        Me.fromDate.Text = DateSerial(selyear, selval, 1)
                        Me.toDate.Text = DateSerial(selyear, selval, Date.DaysInMonth(selyear, selval))
                    End If

            End Select
            ' Writes the picker values back, so the cell shows the range the pickers now hold, in
            ' the same format.
            If Me.fromDate.CustomFormat = "dd/MM/yyyy HH:mm:ss" Then
                Me.dgvCurrent(Me.dgvCurrent.Columns("fldValue").Index, Me.dgvCurrent.SelectedRows(0).Index).Value = Me.fromDate.Value.ToString("dd/MM/yyyy HH:mm:ss") & " TO " & Me.toDate.Value.ToString("dd/MM/yyyy HH:mm:ss")
            Else
                Me.dgvCurrent(Me.dgvCurrent.Columns("fldValue").Index, Me.dgvCurrent.SelectedRows(0).Index).Value = Me.fromDate.Value.ToString("dd/MM/yyyy") & " TO " & Me.toDate.Value.ToString("dd/MM/yyyy")
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

End Class
