' Designer-generated part of a DevExpress form class that declares the form's editors, buttons,
' layout items and grid columns, along with string constants and two SQL queries over incident and
' drug data. Controls are declared WithEvents so that handlers can be attached to their events
' with Handles clauses.
Imports System.ComponentModel
Imports ZenteBex.LockView.My.Resources
Imports DevExpress.XtraTab
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Controls
Imports DevExpress.XtraGrid.Columns
Imports lvComObjStructs
Imports ZenteBex.LockView.CARS.Utilities
Imports DevExpress.Utils
Imports System.Drawing.Printing
Imports DevExpress.XtraGrid
Imports lvSysParamUtil
Imports System.Data.Entity
Imports System.Data.SqlClient
Imports ZenteBex.lvupdate.Models.ContextOdbc
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports ZenteBex.LockView.View.NavigationPages.Wireless

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNarcId
    Inherits DevExpress.XtraEditors.XtraForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tbiConsumedReport As DevExpress.XtraBars.Navigation.TileBarItem
    Friend WithEvents lnkLastKnownLocation As DevExpress.XtraEditors.HyperlinkLabelControl
    Friend WithEvents LayoutControlItem20 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents txtWaste As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem21 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem22 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents btnBatchEdit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents lciBatchEdit As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SimpleButton2 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem23 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents luContainer As DevExpress.XtraEditors.GridLookUpEdit
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ContainerBindingSource As BindingSource
    Friend WithEvents colContainerName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colActive As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colReasonInactive As DevExpress.XtraGrid.Columns.GridColumn

#Region " Properties "

    Public Const AliChkTextBeep As String = "Beep"
    Public Const AliChkTextFlash As String = "Screen Flash"
    ''' <summary>
    ''' These strings match the names of the editors' EditValue and Text properties, so they can be
    ''' passed wherever a member name is expected as text.
    ''' </summary>
    Public Const PropEditValue As String = "EditValue"
    Public Const PropText As String = "Text"
    Public Const Unknown As String = "Unknown"

    Private _isIncidentOn As Boolean

#End Region

#Region "Variables"

    ''' <summary>
    ''' Incidents are soft-deleted: only rows whose Deleted flag is 0 are returned, and the Deleted
    ''' column is still selected along with the audit columns.
    ''' </summary>
    Const SqlSelectIncidents As String = "SELECT IncidentNumber, IncidentDate, Details, AddBy, AddDate, ModifyBy, ModifyDate, Deleted FROM Incidents WHERE Deleted = 0"
    ''' <summary>
    ''' The LEFT JOINs keep a drug even when it has no matching container or drug type, with
    ''' ContainerName or NarcName coming back null. Only non-deleted drugs that carry an incident
    ''' number are kept, and drugs whose incident is flagged deleted are dropped by the NOT IN
    ''' subquery.
    ''' </summary>
    Const SqlSelectIncDrugs As String = "SELECT TagNumber, DrugTypes.NarcName, Containers.ContainerName, IncidentNumber FROM Drugs LEFT JOIN Containers on Containers.ID = Drugs.ContainerID LEFT JOIN DrugTypes ON DrugTypeID = DrugTypes.ID WHERE Drugs.Deleted = 0 AND IncidentNumber IS NOT NULL AND IncidentNumber NOT IN(SELECT IncidentNumber FROM Incidents WHERE Deleted = 1)"

    Dim _isModalOpen As Boolean


    Private _newDrug As lvupdate.Models.ContextSQL.Drug

#End Region


End Class
