Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the import from an office (ImportaParziale) and in the import of the UN
''' exchange-rate files (ImportaTassiUn).
''' </summary>
Public Class SvisteImportaParzialeETassiUnTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Rates to euro's page (TabPage3) of the import from an office: a project that takes
    ''' its rates at the report date (UseDReport, not UseDDoc), whose only entry is reported before
    ''' its first rate, is flagged on both sides (ErrField, ErrHq).</summary>
    <Fact>
    Public Sub UnProgettoADataReportSenzaCambioEMarcato()
        Const Cambio = "insert into cambi (IdValuta, Inizio, Fine, Tasso, IdProgetto, IdSede) values (1002, @p0, @p1, 140, 10000002, 2)"
        Azienda.Sql(Ditta.Db, "update progetti set IdWhat = 3, UseDReport = 1, UseDDoc = 0 where ID = 10000002")
        Azienda.Sql(Ditta.Db, Cambio, New Date(2024, 4, 1), New Date(2024, 4, 30))
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, DataTransazione, DataFattura, DataReport, IdConto, IdValuta, IdProgetto, idprogettorendiconto, IdSede, EuroDepositi, EuroPrelievi, ImportoDepositi, ImportoPrelievi) values (1, @p0, @p1, @p0, 100, 1002, 10000002, 10000002, 2, 10, 0, 1400, 0)", New Date(2024, 3, 15), New Date(2024, 4, 15))
        ' The office's backup restored as this computer's synchro database, as Avvio_importa leaves it.
        Dim sy = "CogeDatiSynchro" & CStr(Azienda.Campo("ApriDbSede", "NomePc"))
        Dim bak = "C:\coge\Backup\" & Ditta.Db & ".bak"
        Azienda.Sql("master", "BACKUP DATABASE [" & Ditta.Db & "] TO DISK = N'" & bak & "'")
        Azienda.Sql("master", "RESTORE DATABASE [" & sy & "] FROM DISK = N'" & bak & "' WITH REPLACE")
        Azienda.Campo("Variabili", "StringaSynchro") = Azienda.Campo("ApriDbSede", "ConnServer") & "Database=" & sy & ";"
        Azienda.Campo("VariabiliComuni", "Id_sede") = 2.0
        Dim f = Apri("ImportaParziale")
        Dim pagina = CType(Controllo(f, "TabPage3"), TabPage)
        CType(pagina.Parent, TabControl).SelectedTab = pagina
        Azienda.ModaliChiuse(Sub() Azienda.Evento(pagina, "OnEnter", EventArgs.Empty))
        Dim r = Azienda.Sql(Ditta.Db, "select ErrField, ErrHq from [TempCambi" & CStr(Azienda.Campo("ApriDbSede", "NomePc")) & "] where IdProgetto = 10000002")
        Assert.Equal({True, True}, r.Rows.Cast(Of DataRow).Single().ItemArray.Select(Function(v) CBool(v)))
    End Sub

    ''' <summary>ImportaTassiUn's import (Command1) of a UN file's row dated "01 Mar 2023", loaded
    ''' in the scratch table with the date, code and rate columns the user gives: the rate is stored
    ''' for March 2023, not from 3 January.</summary>
    <Fact>
    Public Sub UnCambioUnDiMarzoValeDaMarzo()
        Dim tabella = "[TmpCambiUN" & CStr(Azienda.Campo("ApriDbSede", "NomePc")) & "]"
        Azienda.Sql(Ditta.Db, "create table " & tabella & " (idAutonumber int NOT NULL identity(1,1), Col1 nvarchar(18) NULL, Col2 nvarchar(18) NULL, Col3 nvarchar(18) NULL)")
        Azienda.Sql(Ditta.Db, "insert into " & tabella & " (Col1, Col2, Col3) values (@p0, @p1, @p2)", "KES", "01 Mar 2023", "140")
        ' The form is not shown: its Load asks for the Excel file that fills the scratch table.
        Dim f = Azienda.Maschera("ImportaTassiUn")
        For Each colonna In {New Object() {"ColDate", 2.0}, New Object() {"ColCurr", 1.0}, New Object() {"ColRate", 3.0}}
            f.GetType().GetField(CStr(colonna(0)), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f, colonna(1))
        Next
        Azienda.ModaliChiuse(Sub() f.GetType().GetMethod("Command1_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, New Object() {f, EventArgs.Empty}))
        Dim r = Azienda.Sql(Ditta.Db, "select Inizio, Fine from cambiun where IsoValuta = @p0", "KES")
        Assert.Equal({New Date(2023, 3, 1), New Date(2023, 3, 31)}, r.Rows.Cast(Of DataRow).Single().ItemArray.Select(Function(v) CDate(v)))
    End Sub
End Class
