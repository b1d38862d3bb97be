' Reads single values (ids, amounts, dates, a report account, an area description) from the
' project, donation, account and budget-area tables. Most functions pass their argument to
' ComandoId, which binds it as the query's one "?" parameter. They then read only the first row
' returned and fall back to 0, "", Today or "Unknown" when the argument fails IsNt, no row comes
' back or the field checked is NULL. Three kinds of id are passed in: project ids, open-donation
' ids (donazioniaperte.idautonumber) and received-donation ids (donazioniricevute.idautonumber),
' which F_Donazione converts to the donation id used by donazionidettagli. Several functions build
' their SQL in the non-local Ssql, so each such call overwrites the text left by the previous one.
Partial Module Funzioni_leggi_conto_fornitori

    ''' <summary>
    ''' Builds a text command on cn with one positional input parameter, so Sql must contain exactly
    ''' one "?" placeholder. The value is bound rather than concatenated into the SQL.
    ''' </summary>
    Private Function ComandoId(ByVal Sql As String, ByVal Valore As Object) As ADODB.Command
        Dim Cmd As New ADODB.Command
        Cmd.ActiveConnection = cn
        Cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        Cmd.CommandText = Sql
        ' CDbl converts the argument before binding, so the id must be numeric or convertible; for
        ' example the string "42" binds as 42.0, while a non-numeric string throws before any
        ' query runs.
        Cmd.Parameters.Append(Cmd.CreateParameter("id", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , CDbl(Valore)))
        Return Cmd
    End Function

    ''' <summary>
    ''' Returns the ContoReport text of the account whose idconto matches, or "" when the argument
    ''' fails IsNt, the account is not found or the field is NULL.
    ''' </summary>
    Public Function F_ContoReport(ByRef IdMacro As Object) As String
        F_ContoReport = ""
        If Not IsNt(IdMacro) Then
            Dim Rs As New ADODB.Recordset
            ' The 1 and 2 are the ADO keyset cursor and pessimistic lock constants; every Open in
            ' this module passes the same pair.
            Rs.Open(ComandoId("select * from conti where idconto= ?", IdMacro), , 1, 2)
            If Rs.EOF = False Then
                If Not IsNt(Rs.Fields("ContoReport").Value) Then
                    F_ContoReport = Rs.Fields("ContoReport").Value
                End If
            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function

    'Assegna l' Id della Destinazione  al progetto passato come parametro

    Public Function F_idDestinatario(ByRef C_Progetto As Object) As Double
        F_idDestinatario = 0
        If Not IsNt(C_Progetto) Then
            Dim Rs As New ADODB.Recordset
            ' GROUP BY collapses repeated ids across a project's open donations and the > 0 filter
            ' drops unset ones. With no ORDER BY, when a project has several distinct ids the
            ' query does not fix which one comes first and is returned.
            Rs.Open(ComandoId("select iddestinatario from donazioniaperte where iddestinatario > 0 and idprogetto = ? group by iddestinatario", C_Progetto), , 1, 2)
            If Rs.EOF = False Then
                If Not IsNt(Rs.Fields("iddestinatario").Value) Then
                    F_idDestinatario = Rs.Fields("iddestinatario").Value
                End If
            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function
    'Assegna l'Id del referente al progetto passato come parametro

    Public Function F_idReferente(ByRef C_Progetto As Object) As Double
        F_idReferente = 0
        If Not IsNt(C_Progetto) Then
            Dim Rs As New ADODB.Recordset
            ' Same pattern as F_idDestinatario, applied to idReferente.
            Rs.Open(ComandoId("select idReferente from donazioniaperte where idReferente > 0 and idprogetto = ? group by idReferente", C_Progetto), , 1, 2)
            If Rs.EOF = False Then
                If Not IsNt(Rs.Fields("idReferente").Value) Then
                    F_idReferente = Rs.Fields("idReferente").Value
                End If
            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function

    'Assegna l'Id del Corrispondente al progetto passato come parametro

    Public Function F_idCorrispondente(ByRef C_Progetto As Object) As Double
        F_idCorrispondente = 0
        If Not IsNt(C_Progetto) Then
            Dim Rs As New ADODB.Recordset
            ' Same pattern, applied to idCorrispondente; only the first distinct positive value is
            ' returned.
            Rs.Open(ComandoId("select idCorrispondente from donazioniaperte where idcorrispondente > 0 and idprogetto = ? group by idcorrispondente", C_Progetto), , 1, 2)
            If Rs.EOF = False Then
                If Not IsNt(Rs.Fields("IdCorrispondente").Value) Then
                    F_idCorrispondente = Rs.Fields("IdCorrispondente").Value
                End If
            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function

    'Assegna l'Id del Conto Proventi al progetto passato come parametro

    Public Function F_idProventiSad(ByRef C_Progetto As Object) As Double
        F_idProventiSad = 0
        If Not IsNt(C_Progetto) Then
            Dim Rs As New ADODB.Recordset
            ' Reads idConto from the project's open donations; F_ContoProventiSAD reads the same
            ' column, but by open-donation id instead of project id.
            Rs.Open(ComandoId("select idConto from donazioniaperte where idConto > 0 and idprogetto = ? group by idConto", C_Progetto), , 1, 2)
            If Rs.EOF = False Then
                If Not IsNt(Rs.Fields("idconto").Value) Then
                    F_idProventiSad = Rs.Fields("idconto").Value
                End If
            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function

    'Assegna l'Id del Conto Oneri al progetto passato come parametro

    Public Function F_idOneriSad(ByRef C_Progetto As Object) As Double
        F_idOneriSad = 0
        If Not IsNt(C_Progetto) Then
            Dim Rs As New ADODB.Recordset
            ' Same pattern for idContoSad; F_idOneriPartner does the same for idContoPartner.
            Rs.Open(ComandoId("select idContoSad from donazioniaperte where idContoSad > 0 and idprogetto = ? group by idContoSad", C_Progetto), , 1, 2)
            If Rs.EOF = False Then
                If Not IsNt(Rs.Fields("idcontosad").Value) Then
                    F_idOneriSad = Rs.Fields("idcontosad").Value
                End If
            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function

    'Controlla massimo importo donazione sono quota ong non 0 
    Public Function F_maxQuotaOngSad(ByRef C_Progetto As Object) As Double
        F_maxQuotaOngSad = 0
        If Not IsNt(C_Progetto) Then
            Dim Rs As New ADODB.Recordset
            Dim Sql As String
            ' MAX over the join returns a single row even when the project has no detail rows. In
            ' that case the value is NULL, so the result stays 0 through the field check rather
            ' than the EOF check.
            Sql = "select max(Quotaong) as importo from donazioniaperte "
            Sql = Sql & " inner join donazionidettagli on donazioniaperte.idautonumber = donazionidettagli.iddonazione"
            Sql = Sql & " where donazioniaperte.idprogetto = ?"
            Rs.Open(ComandoId(Sql, C_Progetto), , 1, 2)
            If Rs.EOF = False Then
                If Not IsNt(Rs.Fields("importo").Value) Then
                    F_maxQuotaOngSad = Rs.Fields("importo").Value
                End If
            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function


    'Controlla massimo importo donazione se quota Partner non è 0 
    Public Function F_maxQuotaPartnerSad(ByRef C_Progetto As Object) As Double
        F_maxQuotaPartnerSad = 0
        If Not IsNt(C_Progetto) Then
            Dim Rs As New ADODB.Recordset
            Dim Sql As String
            ' Same join and project filter as F_maxQuotaOngSad, taking the largest
            ' QuotaControparte over all the project's detail rows.
            Sql = "select max(QuotaControparte) as importo from donazioniaperte "
            Sql = Sql & " inner join donazionidettagli on donazioniaperte.idautonumber = donazionidettagli.iddonazione"
            Sql = Sql & " where donazioniaperte.idprogetto = ?"
            Rs.Open(ComandoId(Sql, C_Progetto), , 1, 2)
            If Rs.EOF = False Then
                If Not IsNt(Rs.Fields("importo").Value) Then
                    F_maxQuotaPartnerSad = Rs.Fields("importo").Value
                End If
            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function


    'Controlla massimo importo donazione per parcheggiare conto movimenti 
    Public Function F_MaxImportoSad(ByRef C_Progetto As Object) As Double
        F_MaxImportoSad = 0
        If Not IsNt(C_Progetto) Then
            Dim Rs As New ADODB.Recordset
            Dim Sql As String
            ' Largest detail Importo across every open donation of the project, computed the same
            ' way as the two quota maxima above.
            Sql = "select max(Importo) as importo from donazioniaperte "
            Sql = Sql & " inner join donazionidettagli on donazioniaperte.idautonumber = donazionidettagli.iddonazione"
            Sql = Sql & " where donazioniaperte.idprogetto = ?"
            Rs.Open(ComandoId(Sql, C_Progetto), , 1, 2)
            If Rs.EOF = False Then
                If Not IsNt(Rs.Fields("importo").Value) Then
                    F_MaxImportoSad = Rs.Fields("importo").Value
                End If
            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the ID of the first project whose TitoloBreve contains Testo. The result is never
    ''' assigned on the IsNt branch or when nothing matches, so the Long default of 0 is returned
    ''' then.
    ''' </summary>
    Public Function F_IdTitoloBreve(ByVal Testo As String) As Long
        Dim RsProgetto As ADODB.Recordset

        Dim Sql As String
        If IsNt(Testo) Then
        Else
            Sql = "SELECT ID from Progetti "
            Sql = Sql & " where "
            ' Testo is concatenated into the SQL after passing through Controlla_Likestringa and
            ' is wrapped in % wildcards. For example, "scuola" becomes TitoloBreve like
            ' '%scuola%', which matches any title containing that text.
            Sql = Sql & " TitoloBreve like  '%" & Controlla_Likestringa(Testo) & "%'"
            RsProgetto = New ADODB.Recordset
            RsProgetto.Open(Sql, cn, 1, 2)
            If RsProgetto.EOF = False Then
                F_IdTitoloBreve = RsProgetto.Fields("id").Value
            End If
            RsProgetto.Close()
            RsProgetto = Nothing

        End If


    End Function

    'Assegna l'Id del Conto Oneri al progetto passato come parametro

    Public Function F_idOneriPartner(ByRef C_Progetto As Object) As Double
        F_idOneriPartner = 0
        If Not IsNt(C_Progetto) Then
            Dim Rs As New ADODB.Recordset
            ' The project's first distinct positive idContoPartner, following the same group-by
            ' pattern as F_idOneriSad.
            Rs.Open(ComandoId("select idContoPartner from donazioniaperte where idContoPartner > 0 and idprogetto = ? group by idContoPartner", C_Progetto), , 1, 2)
            If Rs.EOF = False Then
                If Not IsNt(Rs.Fields("idcontopartner").Value) Then
                    F_idOneriPartner = Rs.Fields("idcontopartner").Value
                End If
            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function

    ''' <summary>
    ''' The argument is compared with donazioniaperte.idautonumber, the donation id.
    ''' </summary>
    Public Function F_idPartner(ByRef C_Donazione As Object) As Decimal
        F_idPartner = 0
        If Not IsNt(C_Donazione) Then
            Dim Rs As New ADODB.Recordset

            ' Ssql is not declared here, so building the query overwrites any text a caller had in
            ' Ssql.
            Ssql = "select "
            Ssql = Ssql & " idcontroparte "
            Ssql = Ssql & " from "
            Ssql = Ssql & " donazioniaperte inner join donazionidettagli on "
            Ssql = Ssql & " donazioniaperte.idautonumber = donazionidettagli.iddonazione"
            ' The descending order puts the largest idcontroparte of the donation's detail rows
            ' first, and only that row is read.
            Ssql = Ssql & " where donazioniaperte.idautonumber = ? order by idcontroparte desc"
            Rs.Open(ComandoId(Ssql, C_Donazione), , 1, 2)
            If Rs.EOF = False Then
                If Not IsNt(Rs.Fields("idcontroparte").Value) Then
                    F_idPartner = Rs.Fields("idcontroparte").Value
                End If
            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function


    ''' <summary>
    ''' Takes a received-donation id, converts it to its donation id through F_Donazione and returns
    ''' the largest QuotaControparte among that donation's detail rows that have a positive
    ''' idControparte.
    ''' </summary>
    Public Function F_QuotaControparteDonazione(ByRef C_Donazione As Object) As Decimal
        F_QuotaControparteDonazione = 0
        If Not IsNt(C_Donazione) Then
            Dim Rs As New ADODB.Recordset

            Ssql = "select "
            Ssql = Ssql & " QuotaControparte "
            Ssql = Ssql & " from "
            Ssql = Ssql & " donazionidettagli"
            ' VB evaluates Ssql before calling F_Donazione, so the text built so far survives even
            ' though F_Donazione overwrites Ssql. If the received donation is not found,
            ' F_Donazione returns 0 and the query filters on iddonazione = 0. Example: received id
            ' 12 with idDonazione 5 gives "where iddonazione = 5 AND idControparte >0".
            Ssql = Ssql & " where iddonazione = " & F_Donazione(C_Donazione)
            Ssql = Ssql & " AND idControparte >0"
            Ssql = Ssql & " order by QuotaControparte desc"
            Rs.Open(Ssql, cn, 1, 2)
            If Rs.EOF = False Then
                If Not IsNt(Rs.Fields("quotacontroparte").Value) Then
                    F_QuotaControparteDonazione = Rs.Fields("quotacontroparte").Value
                End If
            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function


    Public Function F_DataUltima(ByRef C_Donazione As Object) As Date
        ' Today is the result when the argument fails IsNt or neither the collections nor the
        ' received donation yield a date.
        F_DataUltima = Today
        If Not IsNt(C_Donazione) Then
            Dim Rs As New ADODB.Recordset

            Ssql = "select "
            Ssql = Ssql & " Max(Datafine) as datafine"
            Ssql = Ssql & " from "
            Ssql = Ssql & " donazioniincassi"
            Ssql = Ssql & " where iddonazionericevuta = ?"
            ' Takes the latest Datafine among the collection rows of the received donation.
            Rs.Open(ComandoId(Ssql, C_Donazione), , 1, 2)
            If Rs.EOF = False Then
                If Not IsNt(Rs.Fields("DataFine").Value) Then
                    F_DataUltima = Rs.Fields("DataFine").Value
                Else
                    ' The recordset must be closed before it is reopened for the fallback query,
                    ' because ADO refuses to Open a recordset that is already open.
                    Rs.Close()
                    Ssql = "select "
                    Ssql = Ssql & " *"
                    Ssql = Ssql & " from "
                    Ssql = Ssql & " donazioniricevute"
                    Ssql = Ssql & " where idautonumber = ?"
                    Rs.Open(ComandoId(Ssql, C_Donazione), , 1, 2)
                    ' Fallback: the received donation's own DataDonazione. The final Close after
                    ' the If closes whichever query is open at that point.
                    If Not Rs.EOF AndAlso Not IsNt(Rs.Fields("DataDonazione").Value) Then
                        F_DataUltima = Rs.Fields("DataDonazione").Value
                    End If
                End If
            Else
                ' Same fallback when the first query returns no row at all.
                Rs.Close()
                Ssql = "select "
                Ssql = Ssql & " *"
                Ssql = Ssql & " from "
                Ssql = Ssql & " donazioniricevute"
                Ssql = Ssql & " where idautonumber = ?"
                Rs.Open(ComandoId(Ssql, C_Donazione), , 1, 2)
                If Not Rs.EOF AndAlso Not IsNt(Rs.Fields("DataDonazione").Value) Then
                    F_DataUltima = Rs.Fields("DataDonazione").Value
                End If
            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function


    ''' <summary>
    ''' Like F_QuotaControparteDonazione but with no idControparte filter, returning the largest
    ''' QuotaOng of the donation's detail rows. It builds in the local Sql, so the Ssql written by
    ''' F_Donazione does not touch it.
    ''' </summary>
    Public Function F_QuotaOngDonazione(ByRef C_Donazione As Object) As Decimal
        F_QuotaOngDonazione = 0
        If Not IsNt(C_Donazione) Then
            Dim Rs As New ADODB.Recordset
            Dim Sql As String

            Sql = "select "
            Sql = Sql & " QuotaOng "
            Sql = Sql & " from "
            Sql = Sql & " donazionidettagli"
            Sql = Sql & " where iddonazione = " & F_Donazione(C_Donazione)
            Sql = Sql & " order by QuotaOng desc"
            Rs.Open(Sql, cn, 1, 2)
            If Rs.EOF = False Then
                If Not IsNt(Rs.Fields("QuotaOng").Value) Then
                    F_QuotaOngDonazione = Rs.Fields("QuotaOng").Value
                End If


            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function

    ''' <summary>
    ''' Maps a received-donation id to the idDonazione it belongs to, or 0 when not found. The field
    ''' is assigned without a null check, so a NULL idDonazione raises a conversion error instead of
    ''' returning 0.
    ''' </summary>
    Public Function F_Donazione(ByRef C_Donazione As Object) As Decimal
        F_Donazione = 0
        If Not IsNt(C_Donazione) Then
            Dim Rs As New ADODB.Recordset

            Ssql = "select "
            Ssql = Ssql & " * "
            Ssql = Ssql & " from "
            Ssql = Ssql & " donazioniricevute "
            Ssql = Ssql & " where donazioniricevute.idautonumber = ?"

            Rs.Open(ComandoId(Ssql, C_Donazione), , 1, 2)
            If Rs.EOF = False Then
                F_Donazione = Rs.Fields("idDonazione").Value
            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function


    ''' <summary>
    ''' Returns the idautonumber of the first open donation for the project; without ORDER BY, a
    ''' project with several open donations gets whichever row the database returns first.
    ''' </summary>
    Public Function F_IdDonazioneFromProject(ByRef C_Progetto As Object) As Decimal
        F_IdDonazioneFromProject = 0
        If Not IsNt(C_Progetto) Then
            Dim Rs As New ADODB.Recordset

            Ssql = "select "
            Ssql = Ssql & " * "
            Ssql = Ssql & " from "
            Ssql = Ssql & " donazioniaperte "
            Ssql = Ssql & " where idprogetto = ?"
            Rs.Open(ComandoId(Ssql, C_Progetto), , 1, 2)
            If Rs.EOF = False Then
                F_IdDonazioneFromProject = Rs.Fields("IdAutonumber").Value
            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function


    Public Function F_ImportoDonazioneRic(ByRef C_Donazione As Object) As Decimal
        F_ImportoDonazioneRic = 0
        If Not IsNt(C_Donazione) Then
            Dim Rs As New ADODB.Recordset
            ' Returns the Donazione field of the received donation, with no null check on the
            ' field.
            Rs.Open(ComandoId("select * from donazioniricevute where idautonumber = ?", C_Donazione), , 1, 2)
            If Rs.EOF = False Then
                F_ImportoDonazioneRic = Rs.Fields("Donazione").Value
            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function

    'Ritorna il valore dell'Importo della donazione  se passo un id donazione
    Public Function F_ImportoDonazione(ByRef C_Donazione As Object) As Decimal
        F_ImportoDonazione = 0
        If Not IsNt(C_Donazione) Then
            Dim Rs As New ADODB.Recordset
            ' The argument here is the donation id used by donazionidettagli.iddonazione, and only
            ' the first detail row's importo is returned, not a total across the rows.
            Rs.Open(ComandoId("select * from donazionidettagli where iddonazione = ?", C_Donazione), , 1, 2)
            If Rs.EOF = False Then
                F_ImportoDonazione = Rs.Fields("importo").Value
            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function


    'Ritorna il valore del contoProventi SAD  se passo un id donazione
    Public Function F_ContoProventiSAD(ByRef C_Donazione As Object) As Decimal
        F_ContoProventiSAD = 0
        If Not IsNt(C_Donazione) Then
            Dim Rs As New ADODB.Recordset
            ' Looks up by open-donation id and returns its idconto, the same column
            ' F_idProventiSad reads by project.
            Rs.Open(ComandoId("select * from donazioniaperte where idautonumber = ?", C_Donazione), , 1, 2)
            If Rs.EOF = False Then
                F_ContoProventiSAD = Rs.Fields("idconto").Value
            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function

    Public Function F_IdAreaBil(ByRef C_Progetto As Object) As Double
        F_IdAreaBil = 0
        If Not IsNt(C_Progetto) Then
            Dim Rs As New ADODB.Recordset
            ' Returns the first budget-area row linked to the project; its IdAreaBil is the kind
            ' of value F_Area expects.
            Rs.Open(ComandoId("select * from areabilprogetti where idprogetto = ?", C_Progetto), , 1, 2)
            If Rs.EOF = False Then
                F_IdAreaBil = Rs.Fields("IdAreaBil").Value
            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function


    Public Function F_Area(ByRef C_Progetto As Object) As String
        F_Area = "Unknown"
        If Not IsNt(C_Progetto) Then
            Dim Rs As New ADODB.Recordset
            Ssql = "SELECT "
            Ssql = Ssql & " * from "
            Ssql = Ssql & " AreeBilanci "
            Ssql = Ssql & " where idareabil = ?"
            ' Despite the parameter name, the value is matched against AreeBilanci.idareabil, so
            ' callers pass an area id such as the result of F_IdAreaBil; an unmatched id returns
            ' "Unknown".
            Rs.Open(ComandoId(Ssql, C_Progetto), , 1, 2)
            If Rs.EOF = False Then
                F_Area = Rs.Fields("descrizione").Value
            End If
            Rs.Close()
            Rs = Nothing
        End If
    End Function


End Module
