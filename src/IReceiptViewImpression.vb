''' <summary>
''' Lets a presenter set, but never read back, a flag saying whether an impression was recorded.
''' </summary>
Public Interface IReceiptViewImpression
    WriteOnly Property AdImpression() As Boolean
End Interface
