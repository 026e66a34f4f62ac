' Wraps file dialogs and text file access for the UI: reading timestamps and contents, asking for
' open and save paths, and writing text. PromptAndWrite passes the name and folder to
' PromptForSave, shows that dialog, and sends a confirmed path to Write, so cancelling leaves the
' disk untouched. Both prompts start in the desktop folder when none is given, and they set
' RestoreDirectory so the current directory is put back afterwards.
Imports System.IO
Imports System.Windows.Forms
Imports System.Windows.Forms.FileDialog

Namespace Helpers
Public Module FileHelper

    Public Function GetCreationTime(path As String) As Date
        Return File.GetCreationTime(path)
    End Function

    Public Function GetModifiedTime(path As String) As Date
        Return File.GetLastWriteTime(path)
    End Function

    Public Function PromptForRead(filter As String, Optional dir As String = Nothing) As OpenFileDialog
        ' A Nothing or empty dir falls back to the user's desktop.
        If IsNothingOrEmpty(dir) Then dir = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Dim openFileDialog As OpenFileDialog = New OpenFileDialog With {
            .Filter = filter,
            .InitialDirectory = dir,
            .RestoreDirectory = True
        }
        ' Returns the dialog only when the user confirms; on cancel the caller gets Nothing.
        Return If(openFileDialog.ShowDialog() = DialogResult.OK, openFileDialog, Nothing)
    End Function

    Public Function PromptForSave(filename As String, Optional dir As String = Nothing) As SaveFileDialog
        If IsNothingOrEmpty(dir) Then dir = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Dim dialog As SaveFileDialog = New SaveFileDialog With {
            .FileName = filename,
            .InitialDirectory = dir,
            .RestoreDirectory = True,
            .Title = String.Format("Save {0}", filename)
        }
        ' The dialog is not shown here, so the caller must call ShowDialog and then read FileName.
        Return dialog
    End Function

    Sub PromptAndWrite(filename As String, dir As String, data As String, Optional append As Boolean = False)
        Dim dialog As SaveFileDialog = PromptForSave(filename, dir)
        If dialog.ShowDialog() = DialogResult.OK Then
            ' Cancelling writes nothing.
            Write(dialog.FileName, data, append)
        End If
    End Sub

    ''' <summary>
    ''' Write reports failures in a modal message instead of throwing, but only for the listed I/O
    ''' and memory exceptions. Any other exception, such as an access denial, still reaches the
    ''' caller.
    ''' </summary>
    Public Sub Write(path As String, data As String, Optional append As Boolean = False)
        Try
            ' When append is False, an existing file is overwritten; when True, data is added to
            ' its end.
            My.Computer.FileSystem.WriteAllText(path, data, append)
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is FileNotFoundException OrElse TypeOf ex Is OutOfMemoryException OrElse TypeOf ex Is PathTooLongException
            ModalMsgError(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike Write, Read does not catch anything, so a missing or locked file throws to the
    ''' caller.
    ''' </summary>
    Public Function Read(path As String) As String
        Return File.ReadAllText(path)
    End Function

End Module
End Namespace
