' Browses lock memory stored in lsLockBin. One button lists the serials that have subID 0 rows.
' Another loads a chosen lock's pages and copies its log pages into a simulated flash shown in a
' viewer form. A third scans all log pages and rewrites each row's changeCount to the counter
' stored inside the page data.
Partial Public Class frmLockBrowse

    Private Sub ReadSNs_Click(sender As Object, e As EventArgs) Handles ReadSNs.Click
        Using jcmd = modMisc.newJSQL(modGlobal.ConnectString2)

            lstSerNums.Items.Clear()
            Using dr = jcmd.doReader("select distinct LockSN from lsLockBin where subID=0")

                Do While dr.Read()
                    Dim lockSN As String = dr(0)
                    lstSerNums.Items.Add(lockSN)
                Loop

            End Using
        End Using

    End Sub

    Private Sub btnReadLock_Click(sender As Object, e As EventArgs) Handles btnReadLock.Click

        Dim lockSN As String
        lockSN = lstSerNums.SelectedItem.ToString()

        Dim fSim As jFlash = New jFlash(1024, 4096)
        Dim fview As New frmNewFlashView(fSim)
        fview.Show()
        ' The viewer is already open at this point, so a serial that is not 16 characters leaves
        ' it showing an empty flash.
        If lockSN.Length <> 16 Then Return

        Dim memPages As New sparseArray(Of clsNewFlash.memPage)

        Using jcmd = modMisc.newJSQL(modGlobal.ConnectString2)

            ' The serial list is replaced by page summaries, so ReadSNs must run again before
            ' another lock can be picked.
            lstSerNums.Items.Clear()
            jcmd.startCommand("select Page,changeCount,Data from lsLockBin where LockSN=@@SN and SubID=@@SI order by Page")
            jcmd.addParam("@@SN", lockSN)
            jcmd.addParam("@@SI", 0)
            Using dr = jcmd.doReader()

                Do While dr.Read()
                    Dim cpage As clsNewFlash.memPage = New clsNewFlash.memPage()
                    Dim page As Integer = dr(0)
                    cpage.seqCount = slToUl(dr(1))
                    cpage.datSt = dr(2)
                    memPages(page) = cpage
                    ' Shows each page as six hex digits and its data length, e.g. page &H20003
                    ' with 4096 bytes gives "020003:4096".
                    lstSerNums.Items.Add(String.Format("{0:X6}:{1}", page, cpage.datAsReadonly.Length))

                    Select Case page
                        ' Only pages &H20000 to &H2FFFF go to the flash view, at block page And
                        ' &HFFFF; for example, &H20005 is written as block 5.
                        Case &H20000 To &H2FFFF
                            Dim dat() As Byte = cpage.datAsReadonly
                            fSim.writeBlock(page And &HFFFF, 0, 4096, dat, 0)
                    End Select
                Loop

            End Using
        End Using

    End Sub

    ''' <summary>
    ''' One row whose stored changeCount differs from the counter in its data, with the key needed
    ''' to update it. Dim members of a Structure are Public.
    ''' </summary>
    Public Structure LogPageFixItem
        Public lockSN As String
        Public subID As Integer
        Public page As Integer
        Dim oldChangeCount As Double
        Dim ChangeCount As Double
    End Structure
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim itemList As New List(Of LogPageFixItem)()
        Dim doneList As New Dictionary(Of String, Integer)()
        lstSerNums.Items.Clear()
        Dim totalLoop As Integer = 0
        Dim changes As Integer = 0

        Using jcmd = modMisc.newJSQL(modGlobal.ConnectString2)
            ' 131072 to 196607 is &H20000 to &H2FFFF, the same log page range the viewer loads.
            Using dr = jcmd.doReader("SELECT LockSn,SubID,Page,changeCount,Data from lsLockBin where Page >= 131072 and Page <196608")

                Do While dr.Read()


                    totalLoop += 1
                    ' Updates the caption once every 1024 rows, so the UI shows progress without
                    ' redrawing on each row.
                    If (totalLoop And &H3FF) = 0 Then
                        Button1.Text = String.Format("Scan...{0}", totalLoop)
                        Button1.Refresh()
                    End If
                    Dim time = clsNewFlash.memPage.stringToDat(dr("Data"))
                    ' The counter is read from the page data at offset 4 and compared with the
                    ' changeCount column.
                    Dim dechanger As UInteger = getUL(time, 4)
                    Dim Changer As Double = dr("changeCount")
                    If dechanger <> Changer Then

                        changes += 1
                        Dim LogPageFix As New LogPageFixItem()
                        LogPageFix.lockSN = dr("LockSN")
                        LogPageFix.subID = dr("SubID")
                        LogPageFix.page = dr("Page")
                        LogPageFix.oldChangeCount = Changer
                        LogPageFix.ChangeCount = dechanger
                        doneList(LogPageFix.lockSN) = 1
                        itemList.Add(LogPageFix)
                    End If

                Loop
            End Using
            ' All mismatches are collected before any update runs, so the reader is closed before
            ' the same command object issues UPDATEs.
            lstSerNums.Items.Add(String.Format("Changes {0}/{1}", changes, totalLoop))
            lstSerNums.Refresh()

            Dim fixcounter As Integer = 0
            For Each item In itemList
                ' Updates the caption every 256 fixes.
                If (fixcounter And &HFF) = 0 Then
                    Button1.Text = String.Format("Fixing...{0}", fixcounter)
                    Button1.Refresh()
                End If
                lstSerNums.Items.Add(String.Format("{0}.{1}.{2} {3}/{4}", item.lockSN, item.subID, item.page, item.oldChangeCount, item.ChangeCount))
                jcmd.startCommand("UPDATE lsLockBin SET ChangeCount=@@newChangeCount WHERE lockSN=@@lockSN AND subId=@@subID AND page=@@page")
                jcmd.addParam("@@newchangeCount", item.ChangeCount)
                jcmd.addParam("@@lockSN", item.lockSN)
                jcmd.addParam("@@subID", item.subID)
                jcmd.addParam("@@page", item.page)
                Dim result As Integer = jcmd.doCmd()
                ' Any row count other than exactly 1 is listed as "??n" so missing or duplicate
                ' keys show up.
                If result <> 1 Then
                    lstSerNums.Items.Add(String.Format("??{0}", result))
                End If

                fixcounter += 1
            Next
        End Using

        ' Restores the caption that the progress updates overwrote.
        Me.Button1.Text = "Fix Seq #s"
    End Sub
End Class
