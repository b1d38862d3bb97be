' Looks up account and contact settings through the ADODB connection cn and returns them as
' numbers, text or flags. Most functions open a keyset recordset on one fixed row of
' TabellaContiUtiliContributi, TabellaContiUtiliTransfersHq or tabellacontiutili and return its
' idconto, or 0 when the row or value is missing. The contact helpers chain together:
' IdContoRiLeggi and IdContoRiLeggi_1 pass the type from F_IdTipoAnagrafica into a TipoAnagrafica
' lookup, and F_ProventiRegistrati uses Id_ContoProventi to choose the account it totals.
' F_ContoCompensazioni, Id_ContoCreditiDonor and Id_ContoCreditiDonorLoco also write to the row
' they read, so calling them changes what later reads of that row see.
Imports ADODB
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum

Partial Module Funzioni_leggi_conto_fornitori
    ''' <summary>
    ''' Returns idconto of row id 1 in TabellaContiUtiliContributi. A missing row or an idconto that
    ''' IsNt flags leaves the preset 0. F_CdoEf, F_CdoOng and F_CdoCp follow the same steps for rows
    ''' 2, 3 and 4.
    ''' </summary>
    Function F_CreditoContratto() As Double
        F_CreditoContratto = 0
        ' sqll is not declared here, so each call overwrites the same shared string before the
        ' query runs.
        sqll = "SELECT * From  TabellaContiUtiliContributi where id = 1"
        Dim rs As New ADODB.Recordset
        rs.Open(sqll, cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("idconto").Value) = False Then
                F_CreditoContratto = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
    End Function
    Function F_CdoEf() As Double
        F_CdoEf = 0
        sqll = "SELECT * From  TabellaContiUtiliContributi where id = 2"
        Dim rs As New ADODB.Recordset
        rs.Open(sqll, cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("idconto").Value) = False Then
                F_CdoEf = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
    End Function
    Function F_CdoOng() As Double
        F_CdoOng = 0
        sqll = "SELECT * From  TabellaContiUtiliContributi where id = 3"
        Dim rs As New ADODB.Recordset
        rs.Open(sqll, cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("idconto").Value) = False Then
                F_CdoOng = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
    End Function
    Function F_CdoCp() As Double
        F_CdoCp = 0
        sqll = "SELECT * From  TabellaContiUtiliContributi where id = 4"
        Dim rs As New ADODB.Recordset

        rs.Open(sqll, cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("idconto").Value) = False Then
                F_CdoCp = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Falls back to 2 when IsNt flags idContatto. Because of the Resume Next handler it also
    ''' returns 2 when the contact row is missing, since reading a field at EOF raises an error
    ''' before the assignment. A failed query gives 2 as well. Errors never reach the caller.
    ''' </summary>
    Function F_IdTipoAnagrafica(ByRef idContatto) As Double
        F_IdTipoAnagrafica = 2
        If IsNt(idContatto) = True Then Exit Function
        ' The contact id is converted to Integer before it is concatenated into the SQL text.
        Dim CTP As Integer = idContatto
        Dim rs As New Recordset
        On Error GoTo ERR_F_IdTipoAnagrafica
        rs.Open("select Idtipoanagrafica from contatti where idcontatto = " & CTP, cn, adOpenKeyset, adLockUnspecified)
        F_IdTipoAnagrafica = rs("Idtipoanagrafica").Value
        rs.Close()

        Exit Function
ERR_F_IdTipoAnagrafica:
        Resume Next
    End Function
    ''' <summary>
    ''' Joins the contact to its anagrafica type and then to that type's account. It returns True
    ''' only when the account's IdMastro equals 2. A contact with no match, an id that IsNt flags,
    ''' or any error leaves False.
    ''' </summary>
    Function F_TipoAnagraficaDebito(ByRef idContatto) As Boolean
        F_TipoAnagraficaDebito = False
        If IsNt(idContatto) = True Then Exit Function

        Dim CTP As Integer = idContatto
        Dim rs As New Recordset

        On Error GoTo ERR_F_TipoAnagraficaDebito

        sql = "Select CO.IdMastro FROM contatti C INNER JOIN tipoanagrafica TA ON C.IdTipoAnagrafica = TA.IdTipoAnagrafica INNER JOIN conti CO ON TA.IDConto = CO.IdConto"
        sql = sql & vbCrLf & "Where C.idcontatto = " & CTP

        rs.Open(sql, cn, adOpenKeyset, adLockUnspecified)
        If rs.EOF = False Then
            If rs("IdMastro").Value = 2 Then
                F_TipoAnagraficaDebito = True
            End If
        End If
        rs.Close()

        Exit Function
ERR_F_TipoAnagraficaDebito:
        Resume Next
    End Function
    ''' <summary>
    ''' Returns True when at least one tipoanagrafica row points at idconto. CLng makes a
    ''' non-numeric idconto fail before any query runs.
    ''' </summary>
    Function F_Anagrafica(ByRef idconto) As Boolean
        F_Anagrafica = False
        Dim rs As New ADODB.Recordset
        If IsNt(idconto) = True Then Exit Function
        Ssql = "SELECT *  "
        Ssql = Ssql & " From tipoanagrafica    where   tipoanagrafica.IDConto= " & CLng(idconto)
        rs.Open(Ssql, cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = True Then
        Else
            F_Anagrafica = True
        End If

        rs.Close()


    End Function
    ''' <summary>
    ''' There is no IsNt guard here. CLng(Nothing) gives 0, so a missing id runs the query for
    ''' IdContatto = 0. A NULL or missing NomeSocietà returns "".
    ''' </summary>
    Function F_NomeAn(ByRef idContatto) As String
        Dim rs As New ADODB.Recordset
        F_NomeAn = ""
        Ssql = "Select NomeSocietà from Contatti where IdContatto = " & CLng(idContatto)

        rs.Open(Ssql, cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            If Not IsDBNull(rs("NomeSocietà").Value) Then F_NomeAn = rs("NomeSocietà").Value
        End If
        rs.Close()

    End Function
    ''' <summary>
    ''' The type id comes from F_IdTipoAnagrafica, so an unknown contact is looked up as type 2.
    ''' When the type row exists but idconto is empty, the function value is never assigned and
    ''' keeps the Double default of 0.
    ''' </summary>
    Function IdContoRiLeggi(ByRef idContatto) As Double
        Dim rs As New ADODB.Recordset
        Ssql = "Select * from TipoAnagrafica where IdTipoAnagrafica = " & F_IdTipoAnagrafica(idContatto)
        rs.Open(Ssql, cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            If Not IsNt(rs("idconto").Value) Then
                IdContoRiLeggi = rs("idconto").Value
            End If
        Else
            IdContoRiLeggi = 0
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Uses the same type resolution as IdContoRiLeggi, including its fallback to type 2, but reads
    ''' the idconto1 column.
    ''' </summary>
    Function IdContoRiLeggi_1(ByRef idContatto) As Double
        Dim rs As New ADODB.Recordset
        Ssql = "Select * from TipoAnagrafica where IdTipoAnagrafica = " & F_IdTipoAnagrafica(idContatto)
        rs.Open(Ssql, cn, adOpenKeyset, adLockPessimistic)
        ' An empty idconto1 gives 0, as an empty idconto does in IdContoRiLeggi.
        If rs.EOF = False AndAlso IsNt(rs("idconto1").Value) = False Then
            IdContoRiLeggi_1 = rs("idconto1").Value
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Returns idconto of TabellaContiUtiliTransfersHq row 27, or 0. The other single-row readers
    ''' of this table follow the same steps with their own fixed id.
    ''' </summary>
    Function F_AnticipiEspatriati() As Double

        F_AnticipiEspatriati = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 27 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then F_AnticipiEspatriati = rs("idconto").Value
        End If
        rs.Close()

    End Function
    Function F_AnticipiItalia() As Double

        F_AnticipiItalia = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 14 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then F_AnticipiItalia = rs("idconto").Value
        End If
        rs.Close()

    End Function
    ''' <summary>
    ''' If an error occurs, control jumps to errore and the function returns whatever value is set
    ''' at that point. When the failure comes from opening the query, that value is 0.
    ''' </summary>
    Function F_ContoTransfersPartner() As Double

        On Error GoTo errore

        F_ContoTransfersPartner = 0

        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 36 ", cn, adOpenKeyset, adLockPessimistic)

        If rs.EOF = False Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then F_ContoTransfersPartner = rs("idconto").Value

        End If
        rs.Close()

        Exit Function


errore:
        Exit Function

    End Function

    ''' <summary>
    ''' Reads row 11, the same row Id_ContoContributiPrivatiVincolati returns. If its idconto is
    ''' empty, the value from row 7 is copied into row 11 and saved, so every later read of row 11
    ''' finds it directly.
    ''' </summary>
    Function F_ContoCompensazioni() As Double

        F_ContoCompensazioni = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 11 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then
                ' Update is called with no pending field change on this path.
                rs.Update()
                F_ContoCompensazioni = rs("idconto").Value
            Else

                Dim rs_1 As New ADODB.Recordset

                rs_1.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 7 ", cn, adOpenKeyset, adLockPessimistic)
                ' When row 7 is missing, row 11 is left unchanged and the function returns 0.
                If rs_1.EOF = False Then
                    rs("idconto").Value = rs_1("idconto").Value
                    rs.Update()
                    If Not IsNt(rs("idconto").Value) Then F_ContoCompensazioni = rs("idconto").Value
                End If
                rs_1.Close()
            End If
            ' Reads idconto again after either branch, so the result reflects what is now stored
            ' in row 11.
            If Not IsNt(rs("idconto").Value) Then F_ContoCompensazioni = rs("idconto").Value
        End If
        rs.Close()

    End Function
    ''' <summary>
    ''' Reads a different table, tabellacontiutili, rather than the Transfers or Contributi tables,
    ''' at row id 7.
    ''' </summary>
    Function F_ContoCreditiProgettiRealizzati() As Double

        F_ContoCreditiProgettiRealizzati = 0
        Dim rs As New ADODB.Recordset

        rs.Open("select idconto from tabellacontiutili where id =7", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("idconto").Value) = False Then
                F_ContoCreditiProgettiRealizzati = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()

    End Function
    Function Id_ContoAnticipazioni() As Double
        Id_ContoAnticipazioni = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 22 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_ContoAnticipazioni = rs("idconto").Value
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Reads the same row 22 as Id_ContoAnticipazioni, but returns its IDConto1 column instead of
    ''' idconto.
    ''' </summary>
    Function Id_GruppoAnticipazioni() As Double
        Id_GruppoAnticipazioni = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  IDConto1 From TabellaContiUtiliTransfersHq where id = 22 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto1").Value) Then Id_GruppoAnticipazioni = rs("idconto1").Value
        End If
        rs.Close()
    End Function
    Function Id_ContoProventiDonor() As Double
        Id_ContoProventiDonor = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 4 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_ContoProventiDonor = rs("idconto").Value
        End If
        rs.Close()
    End Function
    Function Id_ContoProventiTerzi() As Double
        Id_ContoProventiTerzi = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 13 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_ContoProventiTerzi = rs("idconto").Value
        End If
        rs.Close()
    End Function
    Function Id_ContoProventiOngValorizzati() As Double
        Id_ContoProventiOngValorizzati = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 15 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_ContoProventiOngValorizzati = rs("idconto").Value
        End If
        rs.Close()
    End Function
    Function Id_ContoProventi() As Double
        Id_ContoProventi = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 18 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_ContoProventi = rs("idconto").Value
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Totals EuroDepositi minus EuroPrelievi for one project's rows on the proventi account within
    ''' an inclusive date range. For example, rows of 100/0 and 0/30 give 70. The function returns 0
    ''' unless the project is set and both dates pass IsNt and IsDate.
    ''' </summary>
    Function F_ProventiRegistrati(ByRef C_Progetto, ByRef DataInizio, ByRef DataFine) As Double
        F_ProventiRegistrati = 0
        If IsNt(C_Progetto) = True Then Exit Function
        If IsNt(DataInizio) = True Then Exit Function
        If IsNt(DataFine) = True Then Exit Function
        If IsDate(DataInizio) = False Then Exit Function
        If IsDate(DataFine) = False Then Exit Function

        Dim rs As New ADODB.Recordset
        Dim SS As String

        SS = "SELECT  SUM(M.EuroDepositi  - M.EuroPrelievi) AS Proventi"
        SS = SS & "   from partitadoppia M "
        SS = SS & "   where "
        SS = SS & "   M.idprogettorendiconto =  " & CLng(C_Progetto)
        SS = SS & "   and "
        SS = SS & "  ("
        SS = SS & "   M.DataTransazione between "
        ' The text returned by StringaData is pasted straight into the BETWEEN clause. Because
        ' BETWEEN includes both ends, transactions dated on DataInizio or DataFine are counted.
        SS = SS & StringaData(DataInizio)
        SS = SS & " and "
        SS = SS & StringaData(DataFine)
        SS = SS & ")"
        SS = SS & "   and   "
        ' The account comes from row 18 via Id_ContoProventi. If that row has no idconto, the
        ' filter becomes idconto = 0.
        SS = SS & "   (M.idconto = " & Id_ContoProventi() & " )"

        rs.Open(SS, cn, adOpenKeyset, adLockPessimistic)

        ' SUM over no matching rows returns one row with a NULL value, which the IsNt check turns
        ' into the preset 0.
        If rs.EOF = False Then
            If Not IsNt(rs("Proventi").Value) Then F_ProventiRegistrati = rs("Proventi").Value
        End If

        rs.Close()

    End Function
    Function Id_ContoProventiOng() As Double

        Id_ContoProventiOng = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 12 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_ContoProventiOng = rs("idconto").Value
        End If
        rs.Close()

    End Function
    Function Id_ContoProventiCParte() As Double

        Id_ContoProventiCParte = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 17 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_ContoProventiCParte = rs("idconto").Value
        End If
        rs.Close()
    End Function
    Function Id_ContoContributiPrivatiVincolati() As Double
        Id_ContoContributiPrivatiVincolati = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 11 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_ContoContributiPrivatiVincolati = rs("idconto").Value
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Returns the idprogetto of the given account, or 0. C_Conto goes through CLng with no IsNt
    ''' guard.
    ''' </summary>
    Function Id_Progetto_conto(ByRef C_Conto) As Double
        Id_Progetto_conto = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  idprogetto From conti where idconto = " & CLng(C_Conto), cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If Not IsNt(rs("idprogetto").Value) Then Id_Progetto_conto = rs("idprogetto").Value
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Every call overwrites the Description of row 3 with fixed text and saves it, even when
    ''' idconto is empty and 0 is returned.
    ''' </summary>
    Function Id_ContoCreditiDonor() As Double
        Id_ContoCreditiDonor = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 3 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.Fields("Description").Value = "Crediti vs Enti Finanziatori Italia"
            If Not IsNt(rs("idconto").Value) Then Id_ContoCreditiDonor = rs("idconto").Value
            rs.Update()
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Sets the Description of row 19 to fixed text. When idconto is empty, it fills it from
    ''' Id_ContoCreditiTerziMM and returns that value.
    ''' </summary>
    Function Id_ContoCreditiDonorLoco() As Double
        Id_ContoCreditiDonorLoco = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 19 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.Fields("Description").Value = "Crediti vs Enti Finanziatori Loco"
            If Not IsNt(rs("idconto").Value) Then
                Id_ContoCreditiDonorLoco = rs("idconto").Value
            Else
                rs.Fields("idconto").Value = Id_ContoCreditiTerziMM()
                Id_ContoCreditiDonorLoco = rs("idconto").Value
            End If
            ' Saves both the description and any idconto filled in, so later calls read the stored
            ' account without calling Id_ContoCreditiTerziMM again.
            rs.Update()
        End If
        rs.Close()
    End Function

End Module
