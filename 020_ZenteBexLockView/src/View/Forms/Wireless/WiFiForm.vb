' Page that shows five labelled info fields and a live monitor of TCP events. The monitor is
' active only between the shown and closed hooks, and it works the same for both backends. There
' is no data to load or save, so those hooks are empty. Each event arriving from ModTCP.TcpMsg is
' marshalled to the UI thread and put at the front of a list. The memo is then redrawn with the
' newest event first. OnOk runs a fixed recipe of device commands through RecipeProcessorService,
' and OnAbort calls Abort on the same service.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports ZenteBex.LockView.Helpers
Imports ZenteBex.LockView.View.Forms.FormTemplates
Imports ZenteBex.LockView.View.Layouts
Imports ZenteBex.lvupdate.Models.ContextSQL
Imports ZenteBex.LockView.Services

Namespace View.Forms.Wireless
    <DesignerCategory("")>
    Public Class WiFiForm
        Inherits NavigationPageFormTemplate
        Private ReadOnly _txt1 As TextEdit = FormHelper.PriralixTextControl("", True)
        Private ReadOnly _txt2 As TextEdit = FormHelper.PriralixTextControl("", True)
        Private ReadOnly _txt3 As TextEdit = FormHelper.PriralixTextControl("", True)
        Private ReadOnly _txt4 As TextEdit = FormHelper.PriralixTextControl("", True)
        Private ReadOnly _txt5 As TextEdit = FormHelper.PriralixTextControl("", True)

        Private ReadOnly _out As MemoEdit = FormHelper.PriralixMemoControl(Nothing, True)

        ''' <summary>
        ''' Event history with the newest at index 0. It is changed only on the UI thread through
        ''' OnTcpMsg.
        ''' </summary>
        Private ReadOnly _msgs As New List(Of TcpEvent)

        Public Sub New()
            ' Both flags are set, so either path (OleDb or Sql) may be taken.
            Facts = New FormFacts With {.HasAccessSupport = True, .HasMsSqlSupport = True}
        End Sub

        Public Overrides Property OleDb As System.Data.OleDb.OleDbConnection

        Public Overrides Property SqlDb As ContextSql
        Public Overrides Property Facts As FormFacts

        Public Overrides ReadOnly Property Title As String = "WiFi Connection Tester"
        Public Overrides ReadOnly Property InitSize As Size = New Size(800, 600)

        Private ReadOnly _group1 As New Dictionary(Of String, Control) From {
            {"Firmware Version", _txt1},
            {"MAC Address", _txt2},
            {"Lock IP Address", _txt3},
            {"Server IP", _txt4},
            {"Server Port", _txt5}
        }

        Private ReadOnly _group2 As New Dictionary(Of String, Control) From {
            {"_Monitor", _out}
        }

        ''' <summary>
        ''' Group name mapped to that group's controls. The whole map is handed to the layout
        ''' initializer in SetupLayout.
        ''' </summary>
        Private ReadOnly _groups As New Dictionary(Of String, Dictionary(Of String, Control)) From {
            {"Info", _group1},
            {"Monitor", _group2}
        }

        Public Overrides Sub SetupLayout()
            'LayoutControl
            TopDownFillGroupLayout.Init(Lc, _groups, Nothing, False)

            ' Windows Forms allows only one parent per control. When the hosting page later adds
            ' Lc to itself, the control moves into the page.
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
            ' AddHandler does not remove duplicates. Shown and Closed must therefore alternate, or
            ' each message would be inserted more than once.
            AddHandler ModTCP.TcpMsg, AddressOf OnTcpMsg
        End Sub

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
            ' Uses the instance from GetInstance, the same accessor OnOk runs its recipe through.
            RecipeProcessorService.GetInstance.Abort()
        End Sub

        Private Sub OnTcpMsg(arg As TcpEvent)
            ' TcpMsg may be raised off the UI thread. Invoke waits while the call repeats on the
            ' UI thread, so _msgs and _out are touched only there.
            If _out.InvokeRequired Then
                _out.Invoke(Sub() OnTcpMsg(arg))
            Else
                _msgs.Insert(0, arg)
                ' The whole text is rebuilt for each event from each TcpEvent's string form. For
                ' example, event A followed by B shows B on the first line and A on the second.
                _out.Text = String.Join(Environment.NewLine, _msgs)
            End If
        End Sub

        Private Async Sub OnOk()
            ' PickedLsn is read once, when this list is built. Changing it while the recipe runs
            ' does not change the T step.
            Dim serverCmds = New List(Of RecipeStep) From {
                New RecipeStep("P2", 1000, 0, "", ""),                          'Out
                New RecipeStep("#USB", 1000, 0, "", ""),                        'Utility
                New RecipeStep("P0", 1000, 0, "", ""),                          'In
                New RecipeStep("T " & ModTCP.PickedLsn, 3000, 0, "YOURS", ""),  'T74E 'Take key by lsn
                New RecipeStep("M1", 3000, 0, "REQUESTED", ""),                 'Opening
                New RecipeStep("ZPR31", 3000, 0, "%ZR", ""),                    'Send Z:0A7E0007034001
                New RecipeStep("Z:0A7E0007034001", 3000, 0, "%Z", ""),          'Calibrate Brake Pad Analog Value
                New RecipeStep("Z:2D7E0000050A231055", 1000, 0, "", ""),        'Int#: 10 Speed ..
                New RecipeStep("Z:037E00080A000000", 1000, 0, "", ""),          'Int#: 10 Forward Run
                New RecipeStep("Z:037E00080A000000", 1000, 0, "", ""),          'Int#: 10 Forward Run
                New RecipeStep("Z:037E00080A000000", 1000, 0, "", ""),          'Int#: 10 Forward Run
                New RecipeStep("M0", 3000, 0, "REQUESTED", ""),                 'Opened
                New RecipeStep("T", 3000, 0, "RELEASED", "")                    'T00
            }
            ' Await hands control back to the UI while the steps run. Because OnOk is an Async
            ' Sub, its caller does not wait for the recipe to finish.
            Await RecipeProcessorService.GetInstance.Run(serverCmds)
        End Sub
    End Class
End Namespace
