' Maps VB6 clipboard calls onto My.Computer.Clipboard. Before each read or write, VB6
' ClipBoardConstants values are translated into Windows Forms data-format names by
' ClipboardConstant2DataFormat, or into TextDataFormat by ClipboardConstant2TextDataFormat for
' text calls. Text calls with a negative format, including the default -1, skip translation and
' use plain text.
Imports System.Windows.Forms
Imports System.Drawing

<VB6Object("VB.Clipboard")>
Public Class VB6Clipboard
   Friend Sub New()
      ' No other code...
   End Sub

   Public Sub Clear()
      My.Computer.Clipboard.Clear()
   End Sub

   ''' <summary>
   ''' Defaults to bitmap; a constant that has no mapping becomes an empty format name.
   ''' </summary>
   Public Function GetData(Optional ByVal format As VBRUN.ClipBoardConstants = VBRUN.ClipBoardConstants.vbCFBitmap) As Object
      Return My.Computer.Clipboard.GetData(ClipboardConstant2DataFormat(CShort(format)))
   End Function

   Public Function GetFormat(ByVal format As VBRUN.ClipBoardConstants) As Boolean
      Return My.Computer.Clipboard.ContainsData(ClipboardConstant2DataFormat(CShort(format)))
   End Function

   Public Function GetText(Optional ByVal format As Integer = -1) As String
      If format < 0 Then
         Return My.Computer.Clipboard.GetText()
      End If

      ' Only vbCFRTF selects RTF text; every other non-negative value reads plain text.
      Return My.Computer.Clipboard.GetText(ClipboardConstant2TextDataFormat(format))
   End Function

   Public Sub SetData(ByVal data As Object, Optional ByVal format As VBRUN.ClipBoardConstants = VBRUN.ClipBoardConstants.vbCFBitmap)
      Dim clipData As New DataObject()
      clipData.SetData(ClipboardConstant2DataFormat(CShort(format)), data)
      ' vbCFDIB maps to the Bitmap name just as vbCFBitmap does, so the data is also stored under
      ' the Dib format to make it readable by either name.
      If format = VBRUN.ClipBoardConstants.vbCFDIB Then
         clipData.SetData(DataFormats.Dib, data)
      End If
      ' Replaces the whole clipboard contents with the new data object.
      My.Computer.Clipboard.SetDataObject(clipData)
   End Sub

   Public Sub SetText(ByVal str As String, Optional ByVal format As Integer = -1)
      If format < 0 Then
         My.Computer.Clipboard.SetText(str)
      Else
         My.Computer.Clipboard.SetText(str, ClipboardConstant2TextDataFormat(format))
      End If
   End Sub

   Private Function ClipboardConstant2DataFormat(ByVal format As Integer) As String
      Select Case format
         Case VBRUN.ClipBoardConstants.vbCFBitmap
            Return DataFormats.Bitmap

         Case VBRUN.ClipBoardConstants.vbCFDIB
            ' A read with vbCFDIB therefore asks for Bitmap, not Dib.
            Return DataFormats.Bitmap

         Case VBRUN.ClipBoardConstants.vbCFEMetafile
            Return DataFormats.EnhancedMetafile

         Case VBRUN.ClipBoardConstants.vbCFFiles
            Return DataFormats.FileDrop

         Case VBRUN.ClipBoardConstants.vbCFMetafile
            Return DataFormats.MetafilePict

         Case VBRUN.ClipBoardConstants.vbCFPalette
            Return DataFormats.Palette

         Case VBRUN.ClipBoardConstants.vbCFRTF
            Return DataFormats.Rtf

         Case VBRUN.ClipBoardConstants.vbCFText
            Return DataFormats.Text

         Case Else
            ' Any constant not listed above gives an empty format name.
            Return ""
      End Select
   End Function

   Private Function ClipboardConstant2TextDataFormat(ByVal format As Integer) As TextDataFormat
      Select Case format
         Case VBRUN.ClipBoardConstants.vbCFRTF
            Return TextDataFormat.Rtf
         Case Else
            ' Every value other than vbCFRTF, including vbCFText and the non-text constants, falls
            ' back to plain text.
            Return TextDataFormat.Text
      End Select
   End Function

End Class
