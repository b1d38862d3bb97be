Imports Excel = Microsoft.Office.Interop.Excel
Imports Word = Microsoft.Office.Interop.Word
Imports Outlook = Microsoft.Office.Interop.Outlook

#Region "UpgradeSupport"
''' <summary>
''' Fields are initialised when the module is first used, so the COM objects are created once and
''' shared by every caller.
''' </summary>
Module UpgradeSupport

    ' -  ExcelGlobal - Global instance of Excel Global interface object
    Friend ExcelGlobal_definst As Excel.Global = New Excel.Global

    ' -  WordGlobal - Global instance of Word Global interface object
    Friend WordGlobal_definst As Word.Global = New Word.Global

    ' -  OutlookApplication - Global instance of Outlook Application interface object
    Friend OutlookApplication_definst As Outlook.Application = New Outlook.Application

End Module
#End Region
