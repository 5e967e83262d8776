''' <summary>
''' The dataset that odbcDAItemsAll fills: one table, "Items", whose columns come from the select
''' through the adapter's TableMappings.
''' </summary>
Public Class dsItemsAll
    Inherits DataSet

    Public Sub New()
        MyBase.New()
        Me.Tables.Add("Items")
    End Sub
End Class
