' The labels that the menus show and the parser that reads them back (TextCatalog).
Public Class CatalogTests
    Private ReadOnly catalog As New TextCatalog()

    <Fact>
    Public Sub ActionLabelsReadBackToTheirAction()
        For v = catalog.ActionTypeMin() To catalog.ActionTypeMax()
            Dim label = catalog.ActionTypeText(CType(v, TextCatalog.ActionType))
            If label <> "" Then Assert.Equal(v, CInt(catalog.ParseActionType(label)))
        Next
    End Sub

    <Fact>
    Public Sub UnknownLabelParsesToMinusOne()
        Assert.Equal(-1, CInt(catalog.ParseItemQuality("no such label")))
    End Sub
End Class
