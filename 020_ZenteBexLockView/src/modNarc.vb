' Formats dates for display: a NARC-format date string with optional time, a DevExpress grid
' handler applying it to date columns, and a getter for the ORM's global connection string.
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Utils

Module modNarc

    ''' <summary>
    ''' With show True it appends DISPLAY_TIMEFORMAT, and showSecs False then removes every ":ss"
    ''' from the combined format; showSecs does nothing when show is False.
    ''' </summary>
    Public Function ShowNarcDate(ByVal [date] As DateTime, Optional ByVal show As Boolean = True, Optional ByVal showSecs As Boolean = True) As String

        Dim format As String = DISPLAY_DATEFORMAT_NARC
        If show Then
            format = format & " " & DISPLAY_TIMEFORMAT
            If Not showSecs Then format = format.Replace(":ss", "")
        End If
        Return [date].ToString(format)
    End Function

    ''' <summary>
    ''' Acts only on "Date" field names, row index not Integer.MinValue and non-DBNull values.
    ''' ExpirationDate columns get a date-only column format; other date values are replaced by
    ''' ShowNarcDate text with time and seconds, and unparseable text is left unchanged.
    ''' </summary>
    Public Sub FormatDateColumn(ByVal e As CustomColumnDisplayTextEventArgs)
        If e.Column.FieldName.Contains("Date") Then
            If e.ListSourceRowIndex <> Integer.MinValue Then
                If e.Value IsNot DBNull.Value Then
                    If e.Column.FieldName.Contains("ExpirationDate") Then
                        e.Column.DisplayFormat.FormatType = FormatType.DateTime
                        e.Column.DisplayFormat.FormatString = DISPLAY_DATEFORMAT_NARC
                    Else
                        Dim [date] As DateTime
                        If DateTime.TryParse(CStr(e.Value), [date]) Then
                            e.DisplayText = modNarc.ShowNarcDate([date])
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the ORM's global connection string via CStr.
    ''' </summary>
    Public Function GetOdbcConnString() As String
        Return CStr(lvupdate.Models.ContextSQL.OrmGlobal.ConnectionString)
    End Function
End Module
