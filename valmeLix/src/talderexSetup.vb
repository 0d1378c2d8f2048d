Imports System.Data
Imports System.Data.Odbc
Imports MySql.Data.MySqlClient
Imports MySqlBackup
Imports renriZa.talderexDatabaseTools
Imports renriZa.talderexCrypt
Imports renriZa.talderexFileToTable
Imports renriZa.talderexRAFiles

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class talderexSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dispose releases this container only when disposing is True, so anything added to it is
    ''' released together with the form and should not be disposed separately.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets handlers attach through Handles clauses. Assigning a new control to any of
    ''' these fields moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents ep1 As System.Windows.Forms.ErrorProvider
    ''' <summary>
    ''' Dim-free Friend fields are visible to any code in the same assembly, so other forms can
    ''' reach these controls directly and may depend on these names.
    ''' </summary>
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlSetup As System.Windows.Forms.Panel
    Friend WithEvents pnlMenu As System.Windows.Forms.Panel
    Friend WithEvents linklblExit As System.Windows.Forms.LinkLabel
    Friend WithEvents lstUsers As System.Windows.Forms.ListBox
    Friend WithEvents linklblUserlist As System.Windows.Forms.LinkLabel
    Friend WithEvents linklblCancel As System.Windows.Forms.LinkLabel
    Friend WithEvents linklblEdit As System.Windows.Forms.LinkLabel
    Friend WithEvents linklblCreate As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlMenuTree As System.Windows.Forms.Panel
    Friend WithEvents menuTree As System.Windows.Forms.TreeView
    Friend WithEvents pnlUserprivilege As System.Windows.Forms.Panel
    Friend WithEvents lblUserPrivilege As System.Windows.Forms.Label
    ''' <summary>
    ''' RadioButtons that share a parent container exclude one another, so moving one of these into
    ''' a different panel changes which choices clear each other.
    ''' </summary>
    Friend WithEvents rbUser As System.Windows.Forms.RadioButton
    Friend WithEvents rbSuper As System.Windows.Forms.RadioButton
    Friend WithEvents rbAdmin As System.Windows.Forms.RadioButton
    Friend WithEvents pnlUserDetails As System.Windows.Forms.Panel
    Friend WithEvents lblOPW As System.Windows.Forms.Label
    Friend WithEvents userOPW As System.Windows.Forms.TextBox
    Friend WithEvents cmbCategory As System.Windows.Forms.ComboBox
    Friend WithEvents lblCategory As System.Windows.Forms.Label
    Friend WithEvents employeeName As System.Windows.Forms.TextBox
    Friend WithEvents lblEmployee As System.Windows.Forms.Label
    Friend WithEvents employeeID As System.Windows.Forms.TextBox
    Friend WithEvents lblRPW As System.Windows.Forms.Label
    Friend WithEvents userRPW As System.Windows.Forms.TextBox
    Friend WithEvents lblPW As System.Windows.Forms.Label
    Friend WithEvents userPW As System.Windows.Forms.TextBox
    Friend WithEvents pnlID As System.Windows.Forms.Panel
    Friend WithEvents userID As System.Windows.Forms.TextBox
    Friend WithEvents lblID As System.Windows.Forms.Label
    Friend WithEvents pnlSave As System.Windows.Forms.Panel
    Friend WithEvents lblSaveMessage As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSubmit As System.Windows.Forms.Button
    Friend WithEvents linklblAdvanced As System.Windows.Forms.LinkLabel

#Region "Properties"

    ''' <summary>
    ''' Dim at class level makes this field Private, so only talderexSetup, including its other
    ''' partial parts, can use it. It starts as Nothing until a list is assigned.
    ''' </summary>
    Dim fileList As List(Of renriZa.talderexRAFiles)

    ''' <summary>
    ''' Like every reference field, this DataTable is Nothing until code assigns one, so any reader
    ''' must check for Nothing first or it will throw.
    ''' </summary>
    Dim tableUser As DataTable

    ''' <summary>
    ''' This list has the same element type as fileList but is a separate field, so filling one
    ''' leaves the other unchanged.
    ''' </summary>
    Dim userMenuList As List(Of renriZa.talderexRAFiles)
#End Region

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this method when only user code is being
    ''' debugged.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is still disposed even if disposing a component
        ' throws.
        Try
            ' components stays Nothing when the form holds no designer components, so it is
            ' checked before use.
            If disposing AndAlso components IsNot Nothing Then
                ' Disposing the container also disposes each component registered in it.
                components.Dispose()
            End If
        Finally
            ' Passing disposing through tells the base form whether managed resources such as
            ' child controls are being released as well as native ones.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
