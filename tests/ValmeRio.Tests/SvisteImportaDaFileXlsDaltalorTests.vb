Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The loops that select a grid row by its index and then read the grid's CurrentRow,
''' which selecting a row does not move in .NET.
''' </summary>
Public Class SvisteImportaDaFileXlsDaltalorTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Utilities > Command1, import of a project's bookkeeping (ImportaDaFileXlsDaltalor):
    ''' a workbook of four rows, one with no budget item (warned, not posted) and one whose budget
    ''' item "voucher" AggiornaValori maps to the contribution account; Command2 posts each other row
    ''' once, with its own description, account and amount.</summary>
    <Fact>
    Public Sub LImportDellaContabilitaDiProgettoRegistraOgniRiga()
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (4701, @p0, 'L01.1', 'L01.1', 10000002, 52, 'D.07', 4, 1)", "Affitti")
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (4702, @p0, 'C.IV.2.1', 'C.IV.2.1', 10000001, 31, 'C.IV.2', 3, 1)", "Cassa Nairobi")
        Dim file = IO.Path.Combine(IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Ditta.Db & "i")).FullName, "ContabilitaProgetto.xlsx")
        Using libro As New ClosedXML.Excel.XLWorkbook()
            Dim s = libro.AddWorksheet("ContabilitaProgetto")
            For Each riga In {New Object() {1, "Affitto ottobre", "L01.1", 120}, New Object() {2, "Senza voce", "", 80}, New Object() {3, "Voucher ottobre", "voucher", 45}, New Object() {4, "Affitto novembre", "L01.1", 30}}
                Dim r = 4 + CInt(riga(0))
                s.Cell(r, 1).Value = CInt(riga(0))
                s.Cell(r, 2).Value = New Date(2024, 10, CInt(riga(0)))
                s.Cell(r, 3).Value = CStr(riga(1))
                s.Cell(r, 4).Value = CStr(riga(2))
                s.Cell(r, 5).Value = CInt(riga(3))
                s.Cell(r, 6).Value = "Cassa"
                s.Cell(r, 7).Value = "Euro"
            Next
            libro.SaveAs(file)
        End Using
        Dim f = Azienda.Maschera("ImportaDaFileXlsDaltalor")
        CType(f.GetType().GetProperty("OpenFileDialog1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), FileDialog).FileName = file
        Azienda.Campo("AbilitazioneUtente", "AB_Synchro") = True
        Salvando(Sub() Clic(Apri("Avvio_utilities"), "Command1"))
        Scegli(f, "DcProgetto", 10000002)
        Azienda.Evento(Controllo(f, "DcProgetto"), "OnLeave", EventArgs.Empty)
        CType(Controllo(f, "Valuta"), ComboBox).SelectedIndex = 0
        CType(Controllo(f, "Combo2"), ComboBox).SelectedIndex = 0
        Scegli(f, "DCBItem1", 4702)
        Scegli(f, "DcBitem2", 100)
        Scegli(f, "DcBItem3", 100)
        Dim messaggi = Clic(f, "Command2")
        Dim t = Azienda.Sql(Ditta.Db, "select Description, IdConto, EuroDepositi from partitadoppia where Ref_Nr like 'Nr. Temp.%' order by NumeroTransazione")
        Assert.Equal({"Affitto ottobre:4701:120", "Voucher ottobre:100:45", "Affitto novembre:4701:30"}, t.Rows.Cast(Of DataRow).Select(Function(r) String.Format("{0}:{1}:{2:0}", r.ItemArray)))
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_MancaConto")) & CStr(Azienda.Chiama("ModuleTraduzioni", "S_RegDel")) & "02/10/2024", messaggi)
    End Sub
End Class
