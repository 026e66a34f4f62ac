''' <summary>Shows a jCol tree (a lock image or a sync's results) in a tree view.</summary>
Friend Class frmColView
    Inherits Form
    Private ReadOnly tree As New TreeView With {.Dock = DockStyle.Fill}
    ''' <summary>The viewer of each title; used on the main form's thread only.</summary>
    Private Shared ReadOnly viewers As New Dictionary(Of String, frmColView)

    Public Sub New(title As String, col As jCol)
        Text = title
        ClientSize = New Size(420, 520)
        Controls.Add(tree)
        addNodes(tree.Nodes, col)
    End Sub

    Private Sub showCol(col As jCol)
        tree.BeginUpdate()
        tree.Nodes.Clear()
        addNodes(tree.Nodes, col)
        tree.EndUpdate()
    End Sub

    Private Shared Sub addNodes(nodes As TreeNodeCollection, col As jCol)
        If col Is Nothing Then Return
        For Each c As jCol In col
            If c.myType = jCol.typeList Then
                addNodes(nodes.Add(c.name).Nodes, c)
            Else
                nodes.Add(c.name & " = " & c.st)
            End If
        Next
    End Sub

    ''' <summary>Shows col in the title's viewer on the main form's thread: opened on the first call
    ''' (and again once closed), showing the newest collection on each later call.</summary>
    Public Shared Sub ShowACollection(title As String, col As jCol)
        frmStart.theFrmStart.BeginInvoke(New MethodInvoker(
            Sub()
                Dim v As frmColView = Nothing
                If viewers.TryGetValue(title, v) AndAlso Not v.IsDisposed Then
                    v.showCol(col)
                Else
                    viewers(title) = New frmColView(title, col)
                    viewers(title).Show()
                End If
            End Sub))
    End Sub
End Class

''' <summary>Shows a classic lock's pages (a jDataDevice) as hex, one page at a time.</summary>
Friend Class frmFlashView
    Inherits Form
    Private ReadOnly dev As jDataDevice
    Private ReadOnly pageNo As New NumericUpDown With {.Dock = DockStyle.Top}
    Private ReadOnly hexBox As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Font = New Font(FontFamily.GenericMonospace, 8)}

    Public Sub New(dev As jDataDevice)
        Me.dev = dev
        ClientSize = New Size(560, 480)
        pageNo.Maximum = Math.Max(dev.numBlocks - 1, 0)
        Controls.Add(hexBox)
        Controls.Add(pageNo)
        AddHandler pageNo.ValueChanged, Sub() showPage()
        AddHandler dev.blockChanged, Sub(s, e) If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf showPage))
        showPage()
    End Sub

    Private Sub showPage()
        Dim dat(dev.blockLength - 1) As Byte
        dev.readBlock(CInt(pageNo.Value), dat, 0)
        Dim sb As New Text.StringBuilder
        For ofs As Integer = 0 To dat.Length - 1 Step 16
            sb.AppendLine(ofs.ToString("X3") & ": " & hexArr(dat, ofs, Math.Min(16, dat.Length - ofs)))
        Next
        hexBox.Text = sb.ToString
    End Sub
End Class

''' <summary>Follows one link's packet log (clsComm.packetLogQueue) as lines of text.</summary>
Friend Class frmPacketLog
    Inherits Form
    Private ReadOnly reader As clsQueue(Of clsComm.packetLogItem).reader
    Private ReadOnly lst As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False, .Font = New Font(FontFamily.GenericMonospace, 8)}
    Private WithEvents tmr As New Timer With {.Interval = 250, .Enabled = True}

    Public Sub New(title As String, comm As clsComm)
        Text = title & " " & comm.commType
        ClientSize = New Size(640, 400)
        Controls.Add(lst)
        reader = New clsQueue(Of clsComm.packetLogItem).reader(comm.packetLogQueue)
    End Sub

    Private Sub tmr_Tick(sender As Object, e As EventArgs) Handles tmr.Tick
        While reader.anyData()
            lst.Items.Add(AdjNow().ToString("HH:mm:ss.fff ") & reader.read().ToString)
            If lst.Items.Count > 2000 Then lst.Items.RemoveAt(0)
        End While
    End Sub

    Private Sub frmPacketLog_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        tmr.Dispose()
    End Sub
End Class
