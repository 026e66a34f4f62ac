' WiFi connection test page with five info fields and a monitor memo laid out in two groups. It
' also holds a fixed command recipe that is started or aborted through the shared
' RecipeProcessorService instance. While shown, the page listens to ModTCP.TcpMsg, moving each
' event onto the UI thread and placing it at the top of the memo. The database properties and
' load/save hooks carry no logic.
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.Services
Imports ZenteBex.LockView.View.Layouts

Namespace View.Forms.WiFi
<System.ComponentModel.DesignerCategory("")>
Public Class ConnTestForm
    Inherits NavigationPageFormTemplate

    ''' <summary>
    ''' OnOk passes this whole list to RecipeProcessorService.Run. The list is public, so a caller
    ''' can change it before a run.
    ''' </summary>
    Public Recipe As New List(Of RecipeStep) From {
        New RecipeStep("P2", 1000, 0, "", ""),
        New RecipeStep("#USB", 1000, 0, "", ""),
        New RecipeStep("P0", 1000, 0, "", ""),
        New RecipeStep("T [LOCK_SN]", 3000, 0, "YOURS", ""),
        New RecipeStep("M1", 3000, 0, "REQUESTED", ""),
        New RecipeStep("ZPR31", 3000, 0, "%ZR", ""),
        New RecipeStep("Z:0A7E0007034001", 3000, 0, "%Z", ""),
        New RecipeStep("Z:2D7E0000050A231055", 1000, 0, "", ""),
        New RecipeStep("Z:037E00080A000000", 1000, 0, "", ""),
        New RecipeStep("Z:037E00080A000000", 1000, 0, "", ""),
        New RecipeStep("Z:037E00080A000000", 1000, 0, "", ""),
        New RecipeStep("M0", 3000, 0, "REQUESTED", ""),
        New RecipeStep("T", 3000, 0, "RELEASED", "")
    }


    Public Sub New()
    End Sub

    Private ReadOnly _txt1 As DevExpress.XtraEditors.TextEdit = FormHelper.PriralixTextControl("", True)
    Private ReadOnly _txt2 As DevExpress.XtraEditors.TextEdit = FormHelper.PriralixTextControl("", True)
    Private ReadOnly _txt3 As DevExpress.XtraEditors.TextEdit = FormHelper.PriralixTextControl("", True)
    Private ReadOnly _txt4 As DevExpress.XtraEditors.TextEdit = FormHelper.PriralixTextControl("", True)
    Private ReadOnly _txt5 As DevExpress.XtraEditors.TextEdit = FormHelper.PriralixTextControl("", True)
    Private ReadOnly _out As DevExpress.XtraEditors.TextEdit = FormHelper.PriralixMemoControl(Nothing, True)

    ''' <summary>
    ''' Newest event is at index 0. Nothing here removes entries, and the list is kept across close
    ''' and re-show.
    ''' </summary>
    Private ReadOnly _msgs As New List(Of TcpEvent)

    Private _OleDb As System.Data.OleDb.OleDbConnection
    Private _SqlDb As ZenteBex.lvupdate.Models.ContextSQL.ContextSql
    Private _Facts As New FormFacts With {.HasAccessSupport = True, .HasMsSqlSupport = True}
    Private _Title As String = "WiFi Connection Tester"
    Private _InitSize As Size = New Size(800, 600)

    ''' <summary>
    ''' Only stored: no member of this form reads OleDb or SqlDb apart from these getters.
    ''' </summary>
    Public Overrides Property OleDb As System.Data.OleDb.OleDbConnection
        Get
            Return _OleDb
        End Get
        Set(value As System.Data.OleDb.OleDbConnection)
            _OleDb = value
        End Set
    End Property

    Public Overrides Property SqlDb As ZenteBex.lvupdate.Models.ContextSQL.ContextSql
        Get
            Return _SqlDb
        End Get
        Set(value As ZenteBex.lvupdate.Models.ContextSQL.ContextSql)
            _SqlDb = value
        End Set
    End Property

    Public Overrides Property Facts As FormFacts
        Get
            Return _Facts
        End Get
        Set(value As FormFacts)
            _Facts = value
        End Set
    End Property

    Public Overrides ReadOnly Property Title As String
        Get
            Return _Title
        End Get
    End Property

    Public Overrides ReadOnly Property InitSize As Size
        Get
            Return _InitSize
        End Get
    End Property

    ''' <summary>
    ''' Instance field initializers run in declaration order, so the _txt and _out fields must stay
    ''' above these dictionaries. If they were declared below, the dictionaries would capture
    ''' Nothing instead of the controls.
    ''' </summary>
    Private ReadOnly _group1 As New Dictionary(Of String, Control) From {
        {"Firmware Version", _txt1},
        {"MAC Address", _txt2},
        {"Lock IP Address", _txt3},
        {"Server IP", _txt4},
        {"Server Port", _txt5}}

    Private ReadOnly _group2 As New Dictionary(Of String, Control) From {
        {"_Monitor", _out}
    }

    Private ReadOnly _groups As New Dictionary(Of String, Dictionary(Of String, Control)) From {
        {"Info", _group1},
        {"Monitor", _group2}
    }

    ''' <summary>
    ''' Lc is filled from _groups first and only then added to the form's controls.
    ''' </summary>
    Public Overrides Sub SetupLayout()
        TopDownFillGroupLayout.Init(Lc, _groups, Nothing, False)
        Controls.Add(Lc)
    End Sub

    Public Overrides Sub InitOleDb()

    End Sub

    Public Overrides Sub InitSqlDb()
    End Sub

    Public Overrides Sub ShownOleDb()
        ' Here, not in SetupLayout, so that a page shown again after its close hook gets the
        ' monitor back. It does not show messages raised before this line runs.
        AddHandler ModTCP.TcpMsg, AddressOf OnTcpMsg
    End Sub

    Public Overrides Sub ShownSqlDb()
        AddHandler ModTCP.TcpMsg, AddressOf OnTcpMsg
    End Sub

    ''' <summary>
    ''' RemoveHandler matches the delegate built from the same method on this instance, which undoes
    ''' the subscription made in the Shown hook.
    ''' </summary>
    Public Overrides Sub ClosedOleDb()
        RemoveHandler ModTCP.TcpMsg, AddressOf OnTcpMsg
    End Sub

    Public Overrides Sub ClosedSqlDb()
        RemoveHandler ModTCP.TcpMsg, AddressOf OnTcpMsg
    End Sub

    Public Overrides Sub SaveOleDb()
    End Sub

    Public Overrides Sub SaveSqlDb()
    End Sub

    Private Sub OnAbort()
        ' Goes to the same singleton instance that OnOk runs the recipe on.
        RecipeProcessorService.GetInstance.Abort()
    End Sub

    Private Sub OnOk()
        RecipeProcessorService.GetInstance.Run(Recipe)
    End Sub

    Private Sub OnTcpMsg(arg As TcpEvent)
        ' The event can arrive off the UI thread. Invoke reruns this method synchronously on the
        ' control's thread, and Return stops the body from also running on the calling thread.
        If _out.InvokeRequired Then
            _out.Invoke(Sub() OnTcpMsg(arg))
            Return
        End If
        _msgs.Insert(0, arg)
        ' String.Join calls each TcpEvent's ToString and rebuilds the whole text on every message.
        _out.Text = String.Join(Environment.NewLine, _msgs)
    End Sub
End Class
End Namespace
