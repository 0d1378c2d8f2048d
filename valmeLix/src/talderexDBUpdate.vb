' Partial Windows Forms class that declares its designer-managed controls and disposal logic. It
' also holds per-form state: a StreamWriter, a MySQL connection, a list of renriZa.talderexRAFiles
' entries, and client status, counter and version values.
Imports System.ComponentModel

Imports MySql.Data.MySqlClient

Imports System.Security.Cryptography
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes the base form's Dispose run even if releasing the components
        ' container throws.
        Try
            ' Components are released only on an explicit Dispose call, and only when the
            ' container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers attach to these controls through Handles clauses.
    ''' </summary>
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbLogDelete As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tbLogCloseDate As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbLogTimeStamp As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lnklblLogSetDefaults_Font_7 As System.Windows.Forms.LinkLabel
    Friend WithEvents chkboxData As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents tbLogDBName As System.Windows.Forms.TextBox
    Friend WithEvents lnklblLogDropTrigger_Font_7 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnklblLogBlockTrigger_Font_7 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnklblLogRefreshFields_Font_7 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnklblLogResetFields_Font_7 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnklblLogUpdateFields_Font_7 As System.Windows.Forms.LinkLabel
    Friend WithEvents rtbQuery As System.Windows.Forms.RichTextBox
    Friend WithEvents rtbValue As System.Windows.Forms.RichTextBox
    Friend WithEvents btnGenerate As System.Windows.Forms.Button

    Private OutputStream As StreamWriter
    Private SQLCon As MySqlConnection

    ''' <summary>
    ''' Nothing until assigned, so any code reading it must check for Nothing first.
    ''' </summary>
    Private listVersion As List(Of renriZa.talderexRAFiles)
    Private clientStatus As Boolean
    ''' <summary>
    ''' Both variables are String, because the single As clause applies to each name in the list.
    ''' </summary>
    Private clientCounter, clientVersion As String

End Class
