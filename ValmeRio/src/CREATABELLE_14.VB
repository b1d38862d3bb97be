Imports System.Data.OleDb
Imports System.Data.SqlClient


Partial Friend Module CreaTabelle_14
    ' The database the tables are made in; Blocco1 reopens it after a failed statement.
    Private CogeDb As String

    Public Sub Sp_CreaTabelle(ByRef newDatabase As String)
        CogeDb = newDatabase
        On Error GoTo Errore
        Blocco1()
        Blocco2()
        Blocco3()
        Blocco4()
        CreaTabCashFlows()

        BloccoDonazioni()

        Blocco6()
        Blocco7()
        Blocco8()
        Blocco9()
        CreaQueryBilanciSynchro()

        CreaTabPersonalizzate()
        CreaTabBilanciETS()

        Exit Sub
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(Ssql)
    End Sub

End Module
