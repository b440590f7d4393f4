''' <summary>
''' Declares three public arrays of printer table rows, shared program-wide; each is Nothing until
''' assigned or ReDimmed.
''' </summary>
Module basLogging

#Region "logger"

    Public WKPrnTable() As PrintSettings.PrinterTableRow
    Public WKPrnTableC() As PrintSettings.PrinterTableRow
    Public WKPrnTableT() As PrintSettings.PrinterTableRow

#End Region

#Region "fuctncode"

#End Region

#Region "common"
#End Region

#Region "proc"
#End Region

#Region "enum"
#End Region

#Region "menu"
#End Region

End Module
