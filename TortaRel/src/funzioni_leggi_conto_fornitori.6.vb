' Looks up configured account ids and related codes, one short query per function, over the shared
' ADO connection cn. Most functions open a keyset cursor with pessimistic locking (arguments 1, 2)
' on one fixed row of TabellaContiUtiliTransfersHq, TabellaContiUtiliContributi or tipoanagrafica.
' They copy one column when a row exists and IsNt does not flag the value, close the recordset,
' and otherwise return a default, usually 0. Functions that build SQL in the module-level strings
' sqll or sSql overwrite them on each call, so their contents cannot be trusted after any lookup.
' A few lookups chain: IdContoRiLeggi and IdContoRiLeggi_1 first resolve a contact's type through
' F_IdTipoAnagrafica, and two transfer lookups can fall back to other lookups.
Partial Module funzioni_leggi_conto_fornitori

    ''' <summary>
    ''' Returns idconto of TabellaContiUtiliTransfersHq row 30. A missing row or a value that IsNt
    ''' flags leaves the 0 default, so 0 means "not configured" to callers.
    ''' </summary>
    Function F_DebitiSad() As Double
        Dim a As Double = 0
        Dim rs As New ADODB.Recordset

        'Apro Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 30 ", cn, 1, 2)

        ' The empty True branch is just "skip when no row"; reading Fields at EOF would raise an
        ' ADO error.
        If rs.EOF = True Then
        Else
            rs.MoveFirst()

            If IsNt(rs.Fields("idconto").Value) = False Then
                a = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()

        Return a

    End Function

    ''' <summary>
    ''' Same pattern as F_DebitiSad, but for row 31.
    ''' </summary>
    Function F_CreditiSad() As Double
        Dim a As Double = 0
        Dim rs As New ADODB.Recordset

        'Apro Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 31 ", cn, 1, 2)

        If rs.EOF = True Then
        Else
            rs.MoveFirst()

            If IsNt(rs.Fields("idconto").Value) = False Then
                a = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()

        Return a

    End Function

    ''' <summary>
    ''' Returns idconto of row 28 and has a fallback when that value is unusable.
    ''' </summary>
    Function F_ContoTransfersDaLoco() As Double
        Dim a As Double = 0
        Dim rs As New ADODB.Recordset

        'Apro Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 28 ", cn, 1, 2)

        If rs.EOF = True Then
        Else
            rs.MoveFirst()

            If IsNt(rs.Fields("idconto").Value) = False Then
                a = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()

        ' The check runs on the Double a, not on the field. When IsNt flags it, the row-2 account
        ' from F_ContoTransfers replaces it, which costs a second query.
        If IsNt(a) Then
            a = F_ContoTransfers()
        End If
        Return a

    End Function

    ''' <summary>
    ''' Returns idconto of row 29, with the 0 default and no fallback.
    ''' </summary>
    Function F_ContoInviiDaloco() As Double
        Dim a As Double = 0
        Dim rs As New ADODB.Recordset

        'Apro Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 29 ", cn, 1, 2)

        If rs.EOF = True Then
        Else
            rs.MoveFirst()

            If IsNt(rs.Fields("idconto").Value) = False Then
                a = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()

        Return a

    End Function

    ''' <summary>
    ''' Returns idconto of row 32. When IsNt flags the result, it falls back to
    ''' F_IdContoTransitorio, as F_ContoTransfersDaLoco does with F_ContoTransfers.
    ''' </summary>
    Function F_ContoInviiTraloco() As Double
        Dim a As Double = 0
        Dim rs As New ADODB.Recordset

        'Apro Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 32 ", cn, 1, 2)

        If rs.EOF = True Then
        Else
            rs.MoveFirst()

            If IsNt(rs.Fields("idconto").Value) = False Then
                a = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()

        If IsNt(a) Then
            a = F_IdContoTransitorio()
        End If

        Return a

    End Function

    ''' <summary>
    ''' Returns idconto of row 7 of TabellaContiUtiliTransfersHq. F_ContoCompensazioni queries the
    ''' same row.
    ''' </summary>
    Function F_ContoPrestitiAProgetti() As Double
        Dim a As Double = 0
        Dim rs As New ADODB.Recordset

        'Apro Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 7 ", cn, 1, 2)

        If rs.EOF = True Then
        Else
            rs.MoveFirst()

            If IsNt(rs.Fields("idconto").Value) = False Then
                a = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()

        Return a

    End Function
    ''' <summary>
    ''' Returns the IdStato of the current site, named by variabili.Id_sedeglobale. It defaults to
    ''' 1, not 0, when the site row is missing or its IdStato is flagged.
    ''' </summary>
    Function Id_StatoGlobale() As Integer
        Id_StatoGlobale = 1
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        ' The site id is concatenated straight into the SQL. This overwrites the shared sqll.
        sqll = "select idstato from elencosedi where idsede = " & variabili.Id_sedeglobale
        rs.Open(sqll, cn, 1, 2)

        ' AndAlso matters here: with And, the field would be read even at EOF and raise an error.
        If rs.EOF = False AndAlso IsNt(rs.Fields("IdStato").Value) = False Then
            Id_StatoGlobale = rs.Fields("IdStato").Value
        End If

        rs.Close()
    End Function


    ''' <summary>
    ''' Returns IDConto1 of tipoanagrafica row id 1. The next six functions repeat this for ids 2 to
    ''' 7, each defaulting to 0.
    ''' </summary>
    Function Id_GruppoClienti() As Integer
        Id_GruppoClienti = 0
        Dim rs As ADODB.Recordset
        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 1"
        rs = New ADODB.Recordset

        rs.Open(sqll, cn, 1, 2)

        If rs.EOF = True Then
        Else
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto1").Value) = False Then
                ' The return type is Integer, so the field value is converted. A fractional value
                ' such as 12.5 would round to 12 (banker's rounding), and one outside the Integer
                ' range would throw.
                Id_GruppoClienti = rs.Fields("idconto1").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Reads tipoanagrafica row id 2.
    ''' </summary>
    Function Id_GruppoFornitori() As Integer
        Id_GruppoFornitori = 0
        Dim rs As ADODB.Recordset
        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 2"
        rs = New ADODB.Recordset

        rs.Open(sqll, cn, 1, 2)

        If rs.EOF = True Then
        Else

            rs.MoveFirst()
            If IsNt(rs.Fields("idconto1").Value) = False Then
                Id_GruppoFornitori = rs.Fields("idconto1").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Reads tipoanagrafica row id 3.
    ''' </summary>
    Function Id_GruppoConsulente() As Integer
        Id_GruppoConsulente = 0
        Dim rs As ADODB.Recordset
        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 3"
        rs = New ADODB.Recordset

        rs.Open(sqll, cn, 1, 2)

        If rs.EOF = True Then
        Else

            rs.MoveFirst()

            If IsNt(rs.Fields("idconto1").Value) = False Then
                Id_GruppoConsulente = rs.Fields("idconto1").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Reads tipoanagrafica row id 4.
    ''' </summary>
    Function Id_GruppoDipendente() As Integer
        Id_GruppoDipendente = 0
        Dim rs As ADODB.Recordset
        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 4"
        rs = New ADODB.Recordset

        rs.Open(sqll, cn, 1, 2)

        If rs.EOF = True Then
        Else

            rs.MoveFirst()
            If IsNt(rs.Fields("idconto1").Value) = False Then
                Id_GruppoDipendente = rs.Fields("idconto1").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Reads tipoanagrafica row id 5.
    ''' </summary>
    Function Id_GruppoCollaboratore() As Integer
        Id_GruppoCollaboratore = 0
        Dim rs As ADODB.Recordset
        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 5"
        rs = New ADODB.Recordset

        rs.Open(sqll, cn, 1, 2)

        If rs.EOF = True Then
        Else
            rs.MoveFirst()

            If IsNt(rs.Fields("idconto1").Value) = False Then
                Id_GruppoCollaboratore = rs.Fields("idconto1").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Reads tipoanagrafica row id 6.
    ''' </summary>
    Function Id_GruppoDonor() As Integer
        Id_GruppoDonor = 0
        Dim rs As ADODB.Recordset
        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 6"
        rs = New ADODB.Recordset

        rs.Open(sqll, cn, 1, 2)

        If rs.EOF = True Then
        Else
            rs.MoveFirst()

            If IsNt(rs.Fields("idconto1").Value) = False Then
                Id_GruppoDonor = rs.Fields("idconto1").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Reads tipoanagrafica row id 7.
    ''' </summary>
    Function Id_GruppoLStaff() As Integer
        Id_GruppoLStaff = 0
        Dim rs As ADODB.Recordset
        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 7"
        rs = New ADODB.Recordset

        rs.Open(sqll, cn, 1, 2)

        If rs.EOF = True Then
        Else

            rs.MoveFirst()

            If IsNt(rs.Fields("idconto1").Value) = False Then
                Id_GruppoLStaff = rs.Fields("idconto1").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Maps a group id to its idmacro in gruppicoge. It returns 0 when IsNt flags the argument,
    ''' when the id is 0 or negative, or when no group matches.
    ''' </summary>
    Function MacroGruppo(ByRef idconto1 As Object) As Integer
        Dim rd As ADODB.Recordset
        MacroGruppo = 0
        If IsNt(idconto1) = True Then Exit Function
        rd = New ADODB.Recordset
        ' idconto1 is an Object, so this comparison is late-bound. The recordset is opened only
        ' inside this block, which is why the Chiudi label and Close sit inside it too.
        If idconto1 > 0 Then
            ' CDbl turns the argument into a number before concatenation. For example, "15"
            ' becomes 15 in the WHERE clause.
            rd.Open("SELECT idmacro From gruppicoge where idgruppo= " & CDbl(idconto1), cn, 1, 2)
            If rd.EOF = True Then
                GoTo Chiudi
            Else
                MacroGruppo = rd.Fields("IdMacro").Value
                GoTo Chiudi
            End If
Chiudi:
            rd.Close()
        End If

    End Function
    ''' <summary>
    ''' Returns True if idconto appears in any tipoanagrafica.IDConto or idconto1 appears in any
    ''' tipoanagrafica.IDConto1. Either match alone is enough. The arguments are not checked with
    ''' IsNt before CDbl.
    ''' </summary>
    Function IdContoLeggi(ByRef idconto As Object, ByRef idconto1 As Object) As Boolean
        Dim rs As ADODB.Recordset
        Dim bc As Boolean = False
        Dim ac As Boolean = False
        IdContoLeggi = False
        rs = New ADODB.Recordset
        sSql = "SELECT tipoanagrafica.IDConto  "
        sSql = sSql + " From tipoanagrafica  "
        sSql = sSql + " where "
        sSql = sSql + " tipoanagrafica.IDConto= " & CDbl(idconto)
        rs.Open(sSql, cn, 1, 2)
        If rs.EOF = True Then
            GoTo Mancainviosede
        Else
            bc = True
        End If
Mancainviosede:
        ' The recordset must be closed before the same object is reopened for the second query
        ' below.
        rs.Close()

        sSql = "SELECT tipoanagrafica.IDConto  "
        sSql = sSql + " From tipoanagrafica  "
        sSql = sSql + " where "
        sSql = sSql + " tipoanagrafica.IDConto1= " & CDbl(idconto1)
        rs.Open(sSql, cn, 1, 2)
        If rs.EOF = True Then
            GoTo Mancaballata
        Else
            ac = True
        End If
Mancaballata:
        rs.Close()

        ' Example: if idconto 120 matches a row but idconto1 matches none, bc is True and ac is
        ' False, so the result is True. Only two misses give False.
        If bc = False And ac = False Then
            GoTo Mancagruppo
        Else
            IdContoLeggi = True
        End If
Mancagruppo:
    End Function

    ''' <summary>
    ''' Returns idconto of TabellaContiUtiliContributi row 1. The following three functions read
    ''' rows 2, 3 and 4 the same way.
    ''' </summary>
    Function F_CreditoContratto() As Double
        F_CreditoContratto = 0

        Dim rs As ADODB.Recordset
        sqll = "SELECT * From  TabellaContiUtiliContributi where id = 1"
        rs = New ADODB.Recordset
        rs.Open(sqll, cn, 1, 2)
        ' No MoveFirst is needed here, because a freshly opened non-empty recordset already sits
        ' on its first record.
        If rs.EOF = False Then
            If IsNt(rs.Fields("idconto").Value) = False Then
                F_CreditoContratto = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Contributions row 2.
    ''' </summary>
    Function F_CdoEf() As Double
        F_CdoEf = 0
        Dim rs As ADODB.Recordset
        sqll = "SELECT * From  TabellaContiUtiliContributi where id = 2"
        rs = New ADODB.Recordset
        rs.Open(sqll, cn, 1, 2)
        If rs.EOF = False Then
            If IsNt(rs.Fields("idconto").Value) = False Then
                F_CdoEf = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Contributions row 3.
    ''' </summary>
    Function F_CdoOng() As Double
        F_CdoOng = 0
        Dim rs As ADODB.Recordset
        sqll = "SELECT * From  TabellaContiUtiliContributi where id = 3"
        rs = New ADODB.Recordset
        rs.Open(sqll, cn, 1, 2)
        If rs.EOF = False Then
            If IsNt(rs.Fields("idconto").Value) = False Then
                F_CdoOng = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Contributions row 4.
    ''' </summary>
    Function F_CdoCp() As Double
        F_CdoCp = 0
        Dim rs As ADODB.Recordset
        sqll = "SELECT * From  TabellaContiUtiliContributi where id = 4"
        rs = New ADODB.Recordset
        rs.Open(sqll, cn, 1, 2)
        If rs.EOF = False Then
            If IsNt(rs.Fields("idconto").Value) = False Then
                F_CdoCp = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Returns a contact's Idtipoanagrafica from contatti. It defaults to 2 when IsNt flags the
    ''' argument or when the query or read fails.
    ''' </summary>
    Function F_IdTipoAnagrafica(ByRef idContatto As Object) As Double
        F_IdTipoAnagrafica = 2
        If IsNt(idContatto) = True Then Exit Function
        Dim Id As Integer = idContatto

        Dim rs As New ADODB.Recordset
        'IdTipoAnagrafica
        On Error GoTo Errore

        ' This call uses lock type 3 (optimistic), unlike the pessimistic 2 used elsewhere in the
        ' module.
        rs.Open("select Idtipoanagrafica from contatti where idcontatto = " & Id, cn, 1, 3)

        F_IdTipoAnagrafica = rs.Fields("Idtipoanagrafica").Value

        rs.Close()

' The normal path also falls through here. The recordset was already closed, so State is 0
' (adStateClosed) and it is not closed twice.
Errore:
        If rs.State <> 0 Then rs.Close()

    End Function
    ''' <summary>
    ''' Tells whether idconto is the IDConto of some tipoanagrafica row. It performs the same check
    ''' as the first half of IdContoLeggi, but returns False when IsNt flags the argument.
    ''' </summary>
    Function F_Anagrafica(ByRef idconto As Object) As Boolean
        Dim rd As ADODB.Recordset
        F_Anagrafica = False
        rd = New ADODB.Recordset

        If IsNt(idconto) = True Then Exit Function

        sSql = "SELECT *  "
        sSql = sSql + " From tipoanagrafica  "
        sSql = sSql + " where "
        sSql = sSql + " tipoanagrafica.IDConto= " & CDbl(idconto)
        rd.Open(sSql, cn, 1, 2)
        If rd.EOF = True Then
            GoTo Mancainviosede
        Else
            F_Anagrafica = True
        End If
Mancainviosede:
        rd.Close()
    End Function
    ''' <summary>
    ''' Resolves a contact to its type's idconto in two steps. First F_IdTipoAnagrafica gives the
    ''' type, then the matching TipoAnagrafica row supplies idconto. It returns 0 if that row is
    ''' missing or the value is flagged.
    ''' </summary>
    Function IdContoRiLeggi(ByRef idContatto As Object) As Double
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        'Anagrafica
        sSql = "Select * from TipoAnagrafica where IdTipoAnagrafica = " & F_IdTipoAnagrafica(idContatto)
        rs.Open(sSql, cn, 1, 2)
        If rs.EOF = False AndAlso IsNt(rs.Fields.Item("idconto").Value) = False Then
            IdContoRiLeggi = rs.Fields.Item("idconto").Value
        Else
            IdContoRiLeggi = 0
        End If
        rs.Close()

    End Function
    ''' <summary>
    ''' Works like IdContoRiLeggi but returns idconto1. With no Else branch, the function keeps the
    ''' Double default of 0 when nothing is read.
    ''' </summary>
    Function IdContoRiLeggi_1(ByRef idContatto As Object) As Double
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        'Anagrafica
        sSql = "Select * from TipoAnagrafica where IdTipoAnagrafica = " & F_IdTipoAnagrafica(idContatto)
        rs.Open(sSql, cn, 1, 2)
        If rs.EOF = False AndAlso IsNt(rs.Fields.Item("idconto1").Value) = False Then
            IdContoRiLeggi_1 = rs.Fields.Item("idconto1").Value
        End If
        rs.Close()
    End Function


    ''' <summary>
    ''' Returns idconto of row 27.
    ''' </summary>
    Function F_AnticipiEspatriati() As Double
        Dim a As Double = 0
        Dim rs As New ADODB.Recordset

        'Apro Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 27 ", cn, 1, 2)

        If rs.EOF = True Then
        Else
            rs.MoveFirst()

            If IsNt(rs.Fields("idconto").Value) = False Then
                a = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()

        Return a

    End Function
    ''' <summary>
    ''' Returns idconto of row 14.
    ''' </summary>
    Function F_AnticipiItalia() As Double
        Dim a As Double = 0
        Dim rs As New ADODB.Recordset

        'Apro Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 14 ", cn, 1, 2)

        If rs.EOF = True Then
        Else
            rs.MoveFirst()

            If IsNt(rs.Fields("idconto").Value) = False Then
                a = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()

        Return a

    End Function
    ''' <summary>
    ''' Returns idconto of row 2. F_ContoTransfersDaLoco also uses it as its fallback.
    ''' </summary>
    Function F_ContoTransfers() As Double
        Dim a As Double = 0
        Dim rs As New ADODB.Recordset

        'Apro Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 2 ", cn, 1, 2)

        If rs.EOF = True Then
        Else
            rs.MoveFirst()

            If IsNt(rs.Fields("idconto").Value) = False Then
                a = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()

        Return a

    End Function
    ''' <summary>
    ''' Returns idconto of row 36, under an error handler that covers the open and the read.
    ''' </summary>
    Function F_ContoTransfersPartner() As Double
        Dim a As Double = 0
        On Error GoTo Errore
        Dim rs As New ADODB.Recordset

        'Apro Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 36 ", cn, 1, 2)

        If rs.EOF = True Then
        Else
            rs.MoveFirst()

            If IsNt(rs.Fields("idconto").Value) = False Then
                a = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
        Return a
' On an error, Return a is never reached, so the function ends with its implicit result of 0,
' whatever a held.
Errore:
    End Function
    ''' <summary>
    ''' Returns idconto of row 11, with 0 when the row is missing or IsNt flags the value.
    ''' </summary>
    Function F_ContoCompensazioni() As Double
        Dim a As Double = 0
        Dim rs As New ADODB.Recordset

        'Apro Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 11 ", cn, 1, 2)

        If rs.EOF = True Then
        Else
            rs.MoveFirst()

            If IsNt(rs.Fields("idconto").Value) = False Then
                If IsNt(rs.Fields("idconto").Value) = False Then
                    rs.Update()
                    a = rs.Fields("idconto").Value

                Else
                    Dim rw As ADODB.Recordset
                    rw = New ADODB.Recordset
                    rw.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 7 ", cn, 1, 2)
                    If rw.EOF = True Then
                    Else
                        rs.Fields("idconto").Value = rw.Fields("idconto").Value
                        rs.Update()
                        a = rs.Fields("idconto").Value
                    End If
                    rw.Close()
                End If
                ' Whichever branch ran, the result is read again from row 11's current idconto
                ' just before the recordset closes.
                a = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
        Return a
    End Function

    ''' <summary>
    ''' Reads row 7 of a different table, tabellacontiutili, not TabellaContiUtiliTransfersHq. It
    ''' returns 0 when that row is missing or IsNt flags the value.
    ''' </summary>
    Function F_ContoCreditiProgettiRealizzati() As Double
        Dim a As Double = 0
        Dim rs As New ADODB.Recordset

        rs.Open("select idconto from tabellacontiutili where id =7", cn, 1, 2)

        If rs.EOF = True Then 'Controllo se esista il record 
        Else
            If IsNt(rs.Fields("idconto").Value) = False Then
                a = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
        Return a 'resituisco il record
    End Function

End Module
