Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the imports: the AICS import's reserves box stopped on a text, and the
''' ledger import from Excel (ImportaDaFileXlsPD) left a date of the closed period as it was.
''' </summary>
Public Class SvisteImportAicsEImportaDaFileXlsTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Budgets > AICS import (ImportAics): with project 10000002 picked, a reserves count
    ''' typed as text ("tre") and left stores nothing and the form goes on (its conversion raised an
    ''' error out of the handler).</summary>
    <Fact>
    Public Sub UnNumeroDiRiserveScrittoInLettereNonFermaLImport()
        Azienda.Sql(Ditta.Db, "update progetti set IdConto1 = 0 where id = 10000002")
        Dim f = Apri("ImportAics")
        Azienda.ModaliChiuse(Sub()
                                 Scegli(f, "DCProgetto", 10000002)
                                 Controllo(f, "NrRes").Text = "tre"
                                 Azienda.Evento(Controllo(f, "NrRes"), "OnLeave", EventArgs.Empty)
                             End Sub)
        Assert.Equal(0, CInt(Azienda.Sql(Ditta.Db, "select IdConto1 from progetti where id = 10000002").Rows(0)(0)))
    End Sub

    ''' <summary>Utilities > import a ledger from Excel (ImportaDaFileXlsPD): a row of project ONG
    ''' dated 15/06/2023, within its closed books (31/12/2023), is moved to the day after the closing
    ''' (the correction was made on a grouped, read-only recordset and failed).</summary>
    <Fact>
    Public Sub UnaDataDelPeriodoChiusoPassaAlGiornoDopoLaChiusura()
        Dim file = IO.Path.Combine(IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Ditta.Db & "h")).FullName, "PN.xlsx")
        Using libro As New ClosedXML.Excel.XLWorkbook()
            Dim s = libro.AddWorksheet("PN")
            s.Cell(5, 2).Value = New Date(2023, 6, 15)
            s.Cell(5, 4).Value = "ONG"
            s.Cell(5, 11).Value = "Affitto"
            s.Cell(5, 15).Value = 100
            libro.SaveAs(file)
        End Using
        Dim f = Azienda.Maschera("ImportaDaFileXlsPD")
        CType(f.GetType().GetProperty("OpenFileDialog1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), FileDialog).FileName = file
        Azienda.Campo("AbilitazioneUtente", "AB_Synchro") = True
        Salvando(Sub() Clic(Apri("Avvio_utilities"), "Command3"))
        Assert.Equal(New Date(2024, 1, 1), CDate(Azienda.Sql(Ditta.Db, "select DataTransazione from ContabilitaProgettoXls").Rows(0)(0)))
    End Sub
End Class
