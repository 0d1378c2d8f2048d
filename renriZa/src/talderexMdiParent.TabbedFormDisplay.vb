' Decides whether a named form needs a new tab in the parent's tab control or brings an existing
' tab forward instead. Tabs are matched by caption, and a matching tab's Tag holds its form, which
' receives values from mdiFrmCall through AccessibleDescription only while it is selected and
' refreshed. The function returns True only when no tab matches and seven or fewer tabs are open;
' in every other case it returns False.
Imports System.ComponentModel
Imports MySql.Data.MySqlClient

Partial Public Class talderexMdiParent
    Inherits System.Windows.Forms.Form

    Public WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Public WithEvents tsbDateTime As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents tsbStatus As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents tsbPg As System.Windows.Forms.ToolStripProgressBar
    Public WithEvents tslCancel As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents pgText As System.Windows.Forms.ToolStripStatusLabel
    Public WithEvents ep1 As System.Windows.Forms.ErrorProvider
    Public WithEvents ToolTipMdi As System.Windows.Forms.ToolTip
    Public WithEvents optionlist1 As New renriZa.optionlist

    ''' <summary>
    '''  THIS FILE IS PART 3 OF THE SAME FILE - THIS IS REQUIRED TO REDUCE THE CODE LINES IN ONE FILE TO OPTIMISE
    '''  LOADING OF CODE FROM VISUAL STUDIO
    ''' </summary>

    Private Function talderexTabedFormDisplay(ByVal talderexFormName As String) As Boolean

        Dim talderexFrm As Form
        Dim bolFormExists As Boolean
        Dim TabPgIdx1 As Integer

        Try
            '************************************************************************
            ' LOOK FOR ALREADY OPEN FORMS IN THE TAB CONTROL
            '************************************************************************
            bolFormExists = False
            Dim intTabItem As Integer
            If Not bolFormExists Then
                ' Matching is exact and case-sensitive on the tab caption, and the first hit ends
                ' the scan.
                For intTabItem = 0 To Me.TabForms.TabPages.Count - 1 Step 1
                    If (Me.TabForms.TabPages(intTabItem).Text = talderexFormName) Then
                        bolFormExists = True
                        Exit For
                    End If
                Next intTabItem
            End If

            If bolFormExists = True Then
                ' Every tab is visited, so if two captions match, the later tab is left selected.
                For TabPgIdx1 = 0 To TabForms.TabPages.Count - 1

                    If TabForms.TabPages(TabPgIdx1).Text = talderexFormName Then
                        TabForms.SelectedIndex = TabPgIdx1
                        talderexFrm = TabForms.SelectedTab.Tag
                        Select Case talderexFrm.Name.ToLower
                            ' Both sides are lowered, so any casing of jobCard matches; that form
                            ' gets all of mdiFrmCall joined, e.g. {"A","B"} builds "A, B, " and
                            ' the trailing two characters are cut to give "A, B".
                            Case "jobCard".ToLower
                                talderexFrm.AccessibleDescription = String.Empty
                                For Each Str As String In mdiFrmCall
                                    talderexFrm.AccessibleDescription &= Str & ", "
                                Next
                                talderexFrm.AccessibleDescription = talderexFrm.AccessibleDescription.Remove(talderexFrm.AccessibleDescription.Length - 2, 2)
                            Case Else
                                ' Other forms receive only the second entry, index 1.
                                talderexFrm.AccessibleDescription = mdiFrmCall(1)
                        End Select
                        talderexFrm.Select()
                        ' Cleared right after Select, so the passed value does not persist on the
                        ' form.
                        talderexFrm.AccessibleDescription = ""
                        talderexFrm.Refresh()
                    End If
                Next TabPgIdx1
            Else
                ' This is the only place the result becomes True; a found tab leaves it at the
                ' default False.
                talderexTabedFormDisplay = True

            End If

            ' Checked after the search, so eight or more open tabs refuse even a new form.
            If TabForms.TabPages.Count > 7 Then
                talderexTabedFormDisplay = False
            End If

        Catch ex As Exception
            ' The result keeps whatever was set before the exception, False by default.
            talderexErrorHandler(ex)
        End Try

    End Function


End Class
