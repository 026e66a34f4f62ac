' Entity for the NotifiedRecipDevice table, with one row per notification sent to a recipient's
' device, keyed by NRD_ID. It records the message ID and key, the send and query response codes
' with their descriptions, and the recipient's reply.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema

<Table("NotifiedRecipDevice")>
Public Class NotifiedRecipDevice


    Public Sub New()

    End Sub
    <Key()>
    Public Property NRD_ID As Integer
    ''' <summary>
    ''' A plain integer matching Notification's key; no navigation property or foreign-key attribute
    ''' enforces the link.
    ''' </summary>
    Public Property NotifyID As Integer
    Public Property RecipID As Integer
    <StringLength(20), Required()>
    Public Property DeviceType As String
    <StringLength(50), Required()>
    Public Property DeviceNumber As String
    Public Property DateSent As DateTime
    <StringLength(16), Required()>
    Public Property Message_ID As String
    <StringLength(50), Required()>
    Public Property Message_KEY As String
    ''' <summary>
    ''' The send status is capped at three characters and the query status at four; longer codes
    ''' fail validation.
    ''' </summary>
    <StringLength(3), Required()>
    Public Property Msg_Response_STATUS As String
    <Required()>
    Public Property Msg_Response_DESC As String
    <StringLength(4), Required()>
    Public Property Query_Response_STATUS As String
    <Required()>
    Public Property Query_Response_DESC As String
    <Required()>
    Public Property RecipResponse As String

End Class
