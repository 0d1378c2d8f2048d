' Holds the designer half of a Windows Forms window: each control is kept in a WithEvents field,
' so methods in the class can attach to its events with Handles clauses. Dispose frees the
' designer's component container before letting the base form release the rest. Two plain fields
' add a flag and a userSpec slot that the class's other members can read and set.
Imports MySql.Data.MySqlClient
Imports renriZa
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class galreniaFileManager
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure MyBase.Dispose still runs if disposing the components throws, so the
        ' form's handle and child controls are released either way.
        Try
            ' disposing is False when called from the finalizer, where other managed objects must
            ' not be touched; components stays Nothing if the container was never created.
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
    ''' Friend WithEvents fields let handlers bind with Handles and let other code in the assembly
    ''' reach the controls.
    ''' </summary>
    Friend WithEvents txtProcId As System.Windows.Forms.TextBox
    Friend WithEvents btnPSBSearch As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnSystemDetail As System.Windows.Forms.Button
    Friend WithEvents btnSystemUpdate As System.Windows.Forms.Button
    Friend WithEvents btnGenerateSystem As System.Windows.Forms.Button
    Friend WithEvents btnDeleteSystem As System.Windows.Forms.Button
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents lblSysCno As System.Windows.Forms.Label
    Friend WithEvents tabFlags As System.Windows.Forms.TabPage
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtFlagConfirm As System.Windows.Forms.TextBox
    Friend WithEvents btnFlagUpdate As System.Windows.Forms.Button
    Friend WithEvents btnFlagShow As System.Windows.Forms.Button
    Friend WithEvents btnFlagCreate As System.Windows.Forms.Button
    Friend WithEvents tabLog As System.Windows.Forms.TabPage
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtLogPId As System.Windows.Forms.TextBox
    Friend WithEvents btnLogShow As System.Windows.Forms.Button
    Friend WithEvents spContLog As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvLog As System.Windows.Forms.DataGridView
    Friend WithEvents spContFlags As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvFlag As System.Windows.Forms.DataGridView
    Friend WithEvents dgvSysCno As System.Windows.Forms.DataGridView
    Friend WithEvents tabContract As System.Windows.Forms.TabPage
    Friend WithEvents spContContract As System.Windows.Forms.SplitContainer
    Friend WithEvents btnContractFetch As System.Windows.Forms.Button
    Friend WithEvents dgvContract As System.Windows.Forms.DataGridView
    Friend WithEvents btnContractPush As System.Windows.Forms.Button

    ''' <summary>
    ''' Starts as False, the Boolean default, until code sets it.
    ''' </summary>
    Private pushFlag As Boolean

    ''' <summary>
    ''' Dim at class level makes this field Private; it is Nothing until assigned.
    ''' </summary>
    Dim userSpec As talderexRAFiles
End Class
