' Builds a maintenance form that shows database-update links according to the user's role and runs
' SQL statements, echoing their progress to on-screen logs. The constructor stores the caller's
' arguments and applies the user's style. Load calls setStyleSCControls only for the "SC" version.
' setStyleSCControls reads role and feature rows from fixdetTable, hides or shows link labels in
' the menu panel, and then stacks the visible ones. The default property talderexExecuteScript
' runs one statement on the shared command, writes the outcome to rtbLog, and also writes failures
' other than duplicates to rtbErrorLog; addToList and the ra setter both call it.
Imports MySql.Data.MySqlClient
Imports renriZa
Imports renriZa.renriZaVariables
Imports vallaDex
Imports System.ComponentModel
Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    'Backgroundworker
    Public WithEvents bw As New System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Shared helper for this form: it applies the style, handles errors and supplies dlistVersion
    ''' when the form loads.
    ''' </summary>
    Dim talderexGV As New renriZaVariables
    Private WithEvents talderexDbsTool As New talderexDatabaseTools
    Dim dbsUtil As New galreniaDatabaseUtilities
    Dim dbUpdate As New galreniaDatabaseUpdate
    ''' <summary>
    ''' The constructor replaces this with the caller's first argument, and its first element
    ''' becomes trnType.
    ''' </summary>
    Dim mdiFrmCall As String() = {""} 'TO RECEIVE VALUE FROM FORM CALLER
    Dim trnType As String = String.Empty
    Private Property ra As String = String.Empty
    ''' <summary>
    ''' Setting this runs sqlStr through the default property with descriptionStr as the log label.
    ''' The returned text is stored in the parameterless ra.
    ''' </summary>
    Private WriteOnly Property ra(ByVal descriptionStr As String) As String
        Set(ByVal sqlStr As String)
            ra = Me(descriptionStr, sqlStr)
        End Set
    End Property
    Dim countInt As Integer = 0
    Dim dbVersion As Integer = 0
    Dim linkClickedStr As String = String.Empty
    ''' <summary>
    ''' A single command is reused for every statement, and each call to the default property
    ''' overwrites its CommandText.
    ''' </summary>
    Dim cmd As New MySql.Data.MySqlClient.MySqlCommand


    Public Sub New(ByVal ParamArray parString() As Object)

        'DEFAULT CODE FROM VB.NET

        MyBase.New()
        Try
            ' The caller must pass a string array as the first argument. If the array is empty,
            ' the resulting exception skips InitializeComponent and goes straight to the handler.
            Me.mdiFrmCall = parString(0)
            Me.trnType = mdiFrmCall(0)
            InitializeComponent()

            'AFTER INITIALIZE COMPONENTS - OVERRIDE DEFAULT STYLE WITH SELECTED STYLE BY USER
            talderexGV.setFormStyleOf(Me)
        Catch ex As Exception
            talderexGV.talderexErrorHandler(ex)
        End Try

    End Sub

    Private Sub talderexDBUpdate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' listVersion is taken from the shared helper before any role-based styling runs.
            listVersion = talderexGV.dlistVersion
            Dim keyVersionName As String = galreniaDictionary.Item("versionName").ToLower
            ' The comparison ignores case. For any version name other than "sc", the link labels
            ' keep their designer visibility and txtToPath is not filled, because
            ' setStyleSCControls sets it.
            Select Case keyVersionName
                Case "SC".ToLower
                    setStyleSCControls(Me.pnlMenu)
            End Select
        Catch ex As Exception

            talderexGV.talderexErrorHandler(ex)
        End Try
    End Sub

    Public Sub setStyleSCControls(ByVal obj As Object) 'obj is control
        Try
            Dim talderexRow As DataRow
            Dim distCustSuppBool As Boolean
            'SET ENABLE/DISABLE MENU OF DISTRIBUTION AND CUSTOMER
            distCustSuppBool = False
            ' The table needs a row with talderexType 'user' and talderexUser 'ENABLE'. Without one, talderexRow
            ' is Nothing, the next line throws, and the Catch skips both the hiding and the
            ' repositioning.
            talderexRow = fixdetTable.Select("talderexType = 'user' AND talderexUser = 'ENABLE'").FirstOrDefault
            ' The role is compared in lower case. ADMIN leaves every label as designed, and any
            ' role other than ADMIN, CLIENT or SUPPORT falls through to the repositioning with
            ' nothing hidden.
            Select Case talderexRow.Item("talderexValue").ToString.ToLower
                Case "ADMIN".ToLower
                    GoTo MARK_END
                Case "CLIENT".ToLower, "SUPPORT".ToLower
                    'SET ALL LINKLABELS COMPLETELY INVISIBLE
                    For Each ctrl As Object In obj.Controls
                        Dim typectrl As Type = ctrl.GetType
                        If typectrl Is GetType(LinkLabel) Then
                            ctrl.Visible = False
                        End If
                    Next
                    ' The exit link is shown again after the blanket hide, so limited roles can
                    ' always leave the form.
                    lnklblExit_Font_7.Visible = True
                    ' The row whose own value is 'dbupdate' is excluded, and both status and user
                    ' must be ENABLE. A feature without a matching row keeps its links hidden.
                    Dim talderexDbUpdateRows As DataRow() = fixdetTable.Select("talderexType = 'dbupdate' AND talderexValue <> 'dbupdate' AND talderexStatus = 'ENABLE' AND talderexUser = 'ENABLE'")
                    For Each drow As DataRow In talderexDbUpdateRows
                        ' This reads the role from talderexRow, not from drow. The role decides
                        ' distCustSuppBool, and for SUPPORT the current drow's ipnsupsys column
                        ' also counts. The flag is set again for every row.
                        Dim talderexValue As String = talderexRow.Item("talderexValue").ToString.ToLower
                        Select Case talderexValue
                            Case "CLIENT".ToLower
                                distCustSuppBool = True
                            Case "SUPPORT".ToLower
                                ' An ipnsupsys of "1" makes visibility depend on the supportSys
                                ' setting. For example, SUPPORT with ipnsupsys "1" and supportSys
                                ' "no" gives False, so that feature's links stay hidden; any other
                                ' ipnsupsys value shows them.
                                Dim talderexSupSysStr As String = drow.Item("ipnsupsys").ToString
                                Select Case talderexSupSysStr
                                    Case "1"
                                        Dim supportSys As String = galreniaDictionary("supportSys").ToLower

                                        Select Case supportSys
                                            Case "YES".ToLower
                                                distCustSuppBool = True
                                            Case Else
                                                distCustSuppBool = False
                                        End Select
                                    Case Else
                                        distCustSuppBool = True
                                End Select

                        End Select

                        'INITIALIZE VALUE TO WORKING VARIABLES
                        Dim talderexValue2 As String = drow.Item("talderexValue").ToString.ToLower

                        ' Both sides are lower-cased, so table values such as "restoreDB" and
                        ' "RESTOREDB" both match.
                        Select Case talderexValue2
                            Case "databackup".ToLower
                                'SET VALUE TO FORM CONTROL
                                lnklblDump_Font_7.Visible = distCustSuppBool

                            Case "clientfix".ToLower
                                'SET VALUE TO FORM CONTROL
                                lnklblClientUpdate_Font_7.Visible = distCustSuppBool

                            Case "clientstatus".ToLower
                                'SET VALUE TO FORM CONTROL
                                lnklblClientStatus_Font_7.Visible = distCustSuppBool

                            Case "syncreset".ToLower
                                'SET VALUE TO FORM CONTROL
                                lnklblResetDefaults_Font_7.Visible = distCustSuppBool

                            Case "copyfolder".ToLower
                                'SET VALUE TO FORM CONTROL
                                lnklblBrTno_Font_7.Visible = distCustSuppBool

                            Case "scriptexecute".ToLower
                                'SET VALUE TO FORM CONTROL
                                lnklblExecuteScript_Font_7.Visible = distCustSuppBool

                            Case "dataupdate".ToLower
                                'SET VALUE TO FORM CONTROL
                                lnklblStructure_Font_7.Visible = distCustSuppBool
                                lnklblStructure1_Font_7.Visible = distCustSuppBool

                            Case "scripttrgcreate".ToLower
                                'SET VALUE TO FORM CONTROL
                                lnklblAutono_Font_7.Visible = distCustSuppBool
                                lnklblSno_Font_7.Visible = distCustSuppBool

                            Case "clientinitialize".ToLower
                                'SET VALUE TO FORM CONTROL
                                lnklblClientInitialize_Font_7.Visible = distCustSuppBool

                            Case "clientsettings".ToLower
                                'SET VALUES TO FORM CONTROL
                                lnklblClientHost1_Font_7.Visible = distCustSuppBool
                                lnklblClientHost2_Font_7.Visible = distCustSuppBool
                                lnklblClientPath_Font_7.Visible = distCustSuppBool

                            Case "datasync".ToLower
                                'SET VALUES TO FORM CONTROLLER
                                lnklblSyncDefTbl_Font_7.Visible = distCustSuppBool
                                lnklblCreateSingleDb_Font_7.Visible = distCustSuppBool
                                lnkLblCreateSyncDbs_Font_7.Visible = distCustSuppBool

                            Case "syncexport".ToLower
                                'SET VALUES TO FORM CONTROLLER
                                lnklblExportDatastoSingledb_Font_7.Visible = distCustSuppBool

                            Case "scriptaidrop".ToLower
                                'SET VALUES TO FORM CONTROLLER
                                lnklblAIRemove_Font_7.Visible = distCustSuppBool

                            Case "synctrack".ToLower
                                'SET VALUES TO FORM CONTROLLER
                                lnklblSynckTracking_Font_7.Visible = distCustSuppBool

                            Case "scriptpartition".ToLower
                                'SET VALUES TO FORM CONTROLLER
                                lnklblRemovePartition_Font_7.Visible = distCustSuppBool

                            Case "scripttrgdrop".ToLower
                                'SET VALUES TO FORM CONTROLLER
                                lnklblDropTriggers_Font_7.Visible = distCustSuppBool

                            Case "scriptdblog".ToLower
                                'SET VALUES TO FORM CONTROLLER
                                lnklblLogSettings_Font_7.Visible = distCustSuppBool

                            Case "scripttrgversion".ToLower
                                'SET VALUES TO FORM CONTROLLER
                                lnklblVersion_Font_7.Visible = distCustSuppBool

                            Case "scripttrglog".ToLower
                                'SET VALUES TO FORM CONTROLLER
                                lnklblLogTrigger_Font_7.Visible = distCustSuppBool

                            Case "restoreDB".ToLower
                                'SET VALUES TO FORM CONTROLLER
                                lnklblRestore_Font_7.Visible = distCustSuppBool

                            Case "dataoperations".ToLower
                                'SET VALUES TO FORM CONTROLLER
                                lnklblWB_Font_7.Visible = distCustSuppBool

                            Case "filepathUpdate".ToLower
                                'SET VALUES TO FORM CONTROLLER
                                lnklblUpdateFilePath_Font_7.Visible = distCustSuppBool
                        End Select
                    Next
            End Select

' Reached by ADMIN through GoTo, by CLIENT and SUPPORT after the feature loop, and by any other
' role directly.
MARK_END:
            'RE-POSITION THE LINK LABELS OF DATABASE UPDATE
            Dim TopInt As Integer = 35
            ' Visible link labels are stacked 20 pixels apart in the order of the Controls
            ' collection. For example, three visible labels get Top values of 35, 55 and 75.
            ' Hidden labels keep their old Top.
            For Each ctrl As Object In obj.Controls
                Dim typectrl As Type = ctrl.GetType
                If typectrl Is GetType(LinkLabel) Then
                    If ctrl.Visible = True Then
                        ctrl.Top = TopInt
                        TopInt = TopInt + 20
                    End If
                End If
            Next


            ' Runs on every path that reaches MARK_END, regardless of role.
            txtToPath.Text = galreniaDictionary.Item("galreniaConfig")
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' As the class's Default property, Me(descriptionStr, sqlStr) calls this. The affected-row
    ''' count is returned as text, so 3 rows gives "3". Any failure returns Nothing.
    ''' </summary>
    Default Public ReadOnly Property talderexExecuteScript(ByVal descriptionStr As String, ByVal sqlStr As String) As String
        Get
            Dim returnInt As Integer = 0
            Try
                ' The description is written first, and "OK" follows on the same entry once the
                ' statement succeeds. Refresh repaints the log while the UI thread is blocked
                ' running the query.
                rtbWrite(descriptionStr & "..........", False, True, "rtbLog")
                Me.rtbLog.Refresh()
                cmd.CommandText = sqlStr
                returnInt = cmd.ExecuteNonQuery
                rtbWrite("OK", True, True, "rtbLog")
                Me.rtbLog.Refresh()
                Return returnInt
            Catch ex As Exception
                ' The first space-separated word of the message is checked. MySQL duplicate errors
                ' such as "Duplicate column name" are written to rtbLog only, so re-adding an
                ' existing object is reported but kept out of rtbErrorLog.
                Select Case ex.Message.Split(New Char() {" "c})(0).ToLower
                    Case "Duplicate".ToLower
                        rtbWrite(vbTab & vbTab & ex.Message, True, True, "rtbLog")
                        Me.rtbLog.Refresh()
                    Case Else
                        rtbWrite(vbTab & vbTab & ex.Message, True, True, "rtbLog")
                        Me.rtbLog.Refresh()
                        ' Other failures are appended to rtbErrorLog together with their
                        ' description, so the error log builds up across calls.
                        rtbErrorLog.Text = rtbErrorLog.Text & descriptionStr & ".........." & ex.Message & vbCrLf
                        Me.rtbErrorLog.Refresh()
                End Select
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' A Friend entry point for the default property, with the same logging and the same return
    ''' value.
    ''' </summary>
    Friend Function addToList(ByVal descriptionStr As String, ByVal sqlStr As String) As String
        Return Me(descriptionStr, sqlStr)
    End Function

End Class
