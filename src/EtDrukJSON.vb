''' <summary>
''' The JSON messages of the link with the collector (EtDruk Android): one command out, one answer
''' back, and the objects that travel in their Data.
''' </summary>
Public Class EtDrukCommand
    ''' <summary>
    ''' Text name of the command, for example "Status" or "NOOP", which the collector reads from the
    ''' "Command" key.
    ''' </summary>
    Public Property Command As String
    ''' <summary>
    ''' Declared as Object, so System.Text.Json writes whatever the runtime value is: the version
    ''' text for "Status", and null when nothing is set, as for "NOOP".
    ''' </summary>
    Public Property Data As Object
End Class

Public Class EtDrukResponse
    Public Property Response As String
    ''' <summary>
    ''' Read back as a JsonElement. The listener turns it into raw JSON text with ToString and
    ''' deserializes that a second time into the type it expects.
    ''' </summary>
    Public Property Data As Object
End Class

Public Class EtDrukConnectedDivice
    Public Property FriendlyName As String
    Public Property SerialNumber As String
    Public Property AppVersion As String
    Public Property DataBaseDate As String
    Public Property ProductsCount As Integer
    Public Property DocumentsCount As Integer
End Class

''' <summary>
''' The lowercase names are the JSON keys the collector stores. A product whose "code" is missing,
''' not a string or empty is answered with "Incorect format".
''' </summary>
Public Class EtDrukProduct
    Public Property code As String
    Public Property name As String
    Public Property selling_price As Decimal
    Public Property purchase_price As Decimal
    Public Property stock As Decimal
    Public Property vat_rate As String
    Public Property unit As String
    Public Property group As String
    Public Property manufacturer As String
    Public Property conversion_unit As String
    Public Property conversion_factor As Decimal
    Public Property last_store_update As String
    Public Property cku As String
    Public Property plu As String
    Public Property symbol As String
    Public Property index As String
    Public Property id As String
End Class

Public Class EtDrukDocuments
    ''' <summary>
    ''' Starts as an empty list, so a missing key leaves no documents rather than Nothing.
    ''' </summary>
    Public Property Documents As New List(Of EtDrukDocument)
End Class

Public Class EtDrukDocument
    Public Property DocDate As String
    Public Property DocType As String
    Public Property DocNumber As String
    Public Property DocName As String
    Public Property CustomerName As String
    Public Property CustomerNIP As String
    Public Property Items As New List(Of EtDrukDocumentItem)
End Class

Public Class EtDrukDocumentItem
    Public Property Code As String
    Public Property Quantity As Decimal
    ''' <summary>
    ''' Nullable, so an item sent without a price keeps Nothing rather than 0.
    ''' </summary>
    Public Property Price As Decimal?
End Class
