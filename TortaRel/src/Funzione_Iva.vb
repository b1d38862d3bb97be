''' <summary>
''' Looks up single values in the database through the connection cn and returns each one as a plain
''' value. The sources are company defaults from datiazienda, town data from comuni, contact and
''' bank fields from contatti, account ids from tabellacontiutilifatture and ivaTabellaContiUtili,
''' and Iva treatment data from ivatrattamento and related tables. Most functions open a local
''' recordset, read only the first row returned and close it. They fall back to a fixed default when
''' IsNt rejects the key, no row comes back or IsNt rejects the field. The functions share no state
''' they depend on, so they can be called in any order, except as the module fields note.
''' </summary>
Module Funzione_Iva
    ''' <summary>
    ''' Scratch query text reused by several functions (ImponibileIva, TrattIva, AliquotaIva,
    ''' ArticoloIva, QuotaDetr, F_IvaAcuisti, F_IvaVendite). It keeps only the last query built and
    ''' is never read back after the Open that uses it.
    ''' </summary>
    Private sqlS As String
    ''' <summary>
    ''' Shared recordset used only by Tipo_IvaND, Tipo_IvaPD and Tipo_Iva. Each of them opens and
    ''' closes it within one call, so those calls must not overlap. TrattIva declares a local of the
    ''' same name that hides this field.
    ''' </summary>
    Private RcdIva As New ADODB.Recordset

    ''' <summary>
    ''' Returns the company's default IDPagamento from the first datiazienda row, or 1 when the
    ''' table is empty or the field is rejected by IsNt.
    ''' </summary>
    Public Function F_PagStandard() As Double
        F_PagStandard = 1
        Dim rs As ADODB.Recordset = New ADODB.Recordset
        With rs
            .Open("select * from datiazienda ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                ' From here an error while reading or converting the field is skipped, leaving the
                ' default 1 in place. Errors in Open or EOF are not covered.
                On Error Resume Next
                If IsNt(.Fields("IDPagamento").Value) = False Then

                    F_PagStandard = .Fields("IDPagamento").Value
                End If

            End If
            .Close()
        End With
    End Function

    Public Function P_Cap(ByRef citta As String) As String
        ' The five-zero default is what callers get for a rejected town name, an unmatched name or
        ' an empty COD_CAP.
        P_Cap = "00000"
        If IsNt(citta) = True Then Exit Function
        Dim RcdIva2 As New ADODB.Recordset

        With RcdIva2

            ' The name goes through Controlla_Likestringa before being placed in a LIKE pattern.
            ' If several comuni rows match, only the first one returned is used, and no ORDER BY
            ' fixes which one that is.
            .Open("select * from comuni where DES_COMUNE like '" & Controlla_Likestringa(citta) & "'", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                On Error Resume Next
                If IsNt(.Fields("COD_CAP").Value) = False Then

                    ' Pads a numeric value to five digits, so 187 becomes "00187". A conversion
                    ' error here is skipped by the handler above, and the default stays.
                    P_Cap = Format(.Fields("COD_CAP").Value, "00000")

                End If

            End If
            .Close()

        End With
    End Function
    ''' <summary>
    ''' Same comuni lookup by town name as P_Cap, but returns DES_PROVIN unformatted, or an empty
    ''' string. It has no error handler, so a failed query reaches the caller.
    ''' </summary>
    Public Function P_Prov(ByRef citta As String) As String
        Dim Val As String = ""

        If IsNt(citta) = True Then Return Val
        Dim RcdIva2 As New ADODB.Recordset

        With RcdIva2

            .Open("select * from comuni where DES_COMUNE like '" & Controlla_Likestringa(citta) & "'", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(.Fields("DES_PROVIN").Value) = False Then Val = .Fields("DES_PROVIN").Value
            End If

            .Close()

        End With
        Return Val
    End Function
    ''' <summary>
    ''' Province by comuni primary key instead of by name. Returns an empty string when no row has
    ''' that idautonumber.
    ''' </summary>
    Public Function P_IdProv(ByRef C_Id As Double) As String
        Dim Val As String = ""

        If IsNt(C_Id) = True Then Return Val
        Dim RcdIva2 As New ADODB.Recordset

        With RcdIva2

            .Open("select * from comuni where idautonumber =" & C_Id, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(.Fields("DES_PROVIN").Value) = False Then Val = .Fields("DES_PROVIN").Value
            End If

            .Close()

        End With
        Return Val
    End Function
    ''' <summary>
    ''' Returns the IdStato of the first comuni row whose name matches, or 0 when nothing matches or
    ''' the field is rejected by IsNt.
    ''' </summary>
    Public Function P_Stato(ByRef citta As String) As Double
        Dim Val As Double = 0

        If IsNt(citta) = True Then Return Val
        Dim RcdIva2 As New ADODB.Recordset

        With RcdIva2

            .Open("select * from comuni where DES_COMUNE like '" & Controlla_Likestringa(citta) & "'", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(.Fields("IdStato").Value) = False Then Val = .Fields("IdStato").Value
            End If

            .Close()
        End With
        Return Val
    End Function
    ''' <summary>
    ''' Key-based twin of P_Stato: the same 0 default, looked up by idautonumber.
    ''' </summary>
    Public Function P_IdStato(ByRef C_Id As Double) As Double
        Dim Val As Double = 0

        If IsNt(C_Id) = True Then Return Val
        Dim RcdIva2 As New ADODB.Recordset

        With RcdIva2

            .Open("select * from comuni where idautonumber =" & C_Id, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(.Fields("IdStato").Value) = False Then Val = .Fields("IdStato").Value
            End If

            .Close()
        End With
        Return Val
    End Function
    ''' <summary>
    ''' This and the following F_ functions down to F_Intestatario each run a separate query on
    ''' contatti by idcontatto to read one column. Each returns an empty string when the id is
    ''' rejected, the contact is missing or the column is rejected by IsNt.
    ''' </summary>
    Public Function F_RagioneSociale(ByRef idContatto As Double) As String
        Dim Soc As String = ""
        If IsNt(idContatto) = True Then Return Soc
        Dim RcdIva2 As New ADODB.Recordset
        With RcdIva2

            .Open("select * from contatti where idcontatto = " & idContatto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(.Fields("nomesocietà").Value) = False Then Soc = .Fields("nomesocietà").Value
            End If

            .Close()
        End With
        Return Soc
    End Function
    ''' <summary>
    ''' Returns cap exactly as stored, without the five-digit padding that P_Cap applies.
    ''' </summary>
    Public Function F_Cap(ByRef idContatto As Double) As String
        Dim Cap As String = ""
        If IsNt(idContatto) = True Then Return Cap
        Dim RcdIva2 As New ADODB.Recordset

        With RcdIva2

            .Open("select * from contatti where idcontatto = " & idContatto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(.Fields("cap").Value) = False Then Cap = .Fields("cap").Value

            End If
            .Close()

        End With
        Return Cap
    End Function
    Public Function F_Citta(ByRef idContatto As Double) As String
        Dim Citta As String = ""
        If IsNt(idContatto) = True Then Return Citta
        Dim RcdIva2 As New ADODB.Recordset

        With RcdIva2

            .Open("select * from contatti where idcontatto = " & idContatto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(.Fields("città").Value) = False Then Citta = .Fields("città").Value
            End If
            .Close()

        End With
        Return Citta
    End Function
    Public Function F_Indirizzo(ByRef idContatto As Double) As String
        Dim Ind As String = ""
        If IsNt(idContatto) = True Then Return Ind
        Dim RcdIva2 As New ADODB.Recordset

        With RcdIva2

            .Open("select * from contatti where idcontatto = " & idContatto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(.Fields("Indirizzo").Value) = False Then Ind = .Fields("Indirizzo").Value

            End If

            .Close()
        End With
        Return Ind
    End Function
    Public Function F_Provincia(ByRef idContatto As Double) As String
        Dim pro As String = ""
        If IsNt(idContatto) = True Then Return pro
        Dim RcdIva2 As New ADODB.Recordset

        With RcdIva2

            .Open("select * from contatti where idcontatto = " & idContatto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(.Fields("statooprovincia").Value) = False Then pro = .Fields("statooprovincia").Value

            End If

            .Close()
        End With
        Return pro
    End Function
    ''' <summary>
    ''' The inner join drops contacts whose idstato has no match in stati, so those give an empty
    ''' string just like a missing contact.
    ''' </summary>
    Public Function F_DescStatoContatto(ByRef idContatto As Double) As String
        Dim desc As String = ""
        If IsNt(idContatto) = True Then Return desc
        Dim RcdIva2 As New ADODB.Recordset

        With RcdIva2

            .Open("select descstato from contatti inner join stati on stati.idstato=contatti.idstato where idcontatto = " & idContatto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            ' AndAlso keeps DescStato from being read when there is no row, so EOF cannot raise an
            ' error here.
            If .EOF = False AndAlso IsNt(.Fields("DescStato").Value) = False Then desc = .Fields("DescStato").Value

            .Close()
        End With
        Return desc
    End Function
    ''' <summary>
    ''' Bank fields Abi, Cab, ccorrente, Cin and IBAN come from one contatti row but through
    ''' separate functions. A caller needing several of them runs one query per field.
    ''' </summary>
    Public Function F_abi(ByRef idContatto As Double) As String
        Dim desc As String = ""
        If IsNt(idContatto) = True Then Return desc
        Dim RcdIva2 As New ADODB.Recordset

        With RcdIva2

            .Open("select * from contatti where idcontatto = " & idContatto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(.Fields("Abi").Value) = False Then desc = .Fields("Abi").Value

            End If

            .Close()
        End With
        Return desc
    End Function
    Public Function F_cab(ByRef idContatto As Double) As String
        Dim desc As String = ""
        If IsNt(idContatto) = True Then Return desc
        Dim RcdIva2 As New ADODB.Recordset

        With RcdIva2

            .Open("select * from contatti where idcontatto = " & idContatto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(.Fields("Cab").Value) = False Then desc = .Fields("Cab").Value

            End If

            .Close()
        End With
        Return desc
    End Function
    Public Function F_CCorrente(ByRef idContatto As Double) As String
        Dim desc As String = ""
        If IsNt(idContatto) = True Then Return desc
        Dim RcdIva2 As New ADODB.Recordset

        With RcdIva2

            .Open("select * from contatti where idcontatto = " & idContatto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(.Fields("ccorrente").Value) = False Then desc = .Fields("ccorrente").Value

            End If

            .Close()
        End With
        Return desc
    End Function

    Public Function F_Cin(ByRef idContatto As Double) As String
        Dim desc As String = ""
        If IsNt(idContatto) = True Then Return desc
        Dim RcdIva2 As New ADODB.Recordset

        With RcdIva2

            .Open("select * from contatti where idcontatto = " & idContatto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(.Fields("Cin").Value) = False Then desc = .Fields("Cin").Value

            End If

            .Close()
        End With
        Return desc
    End Function
    ''' <summary>
    ''' Returns the stored IBAN text as is; nothing here checks its format.
    ''' </summary>
    Public Function F_IBAN(ByRef idContatto As Double) As String
        Dim desc As String = ""
        If IsNt(idContatto) = True Then Return desc
        Dim RcdIva2 As New ADODB.Recordset

        With RcdIva2

            .Open("select * from contatti where idcontatto = " & idContatto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(.Fields("IBAN").Value) = False Then desc = .Fields("IBAN").Value

            End If

            .Close()
        End With
        Return desc
    End Function
    ''' <summary>
    ''' Prefers Intestatario. When IsNt rejects it, the function falls back to nomesocietà, and it
    ''' returns an empty string only when both are rejected.
    ''' </summary>
    Public Function F_Intestatario(ByRef idContatto As Double) As String
        Dim desc As String = ""
        If IsNt(idContatto) = True Then Return desc
        Dim RcdIva2 As New ADODB.Recordset

        With RcdIva2

            .Open("select * from contatti where idcontatto = " & idContatto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(.Fields("Intestatario").Value) = False Then
                    desc = .Fields("Intestatario").Value

                Else
                    If IsNt(.Fields("nomesocietà").Value) = False Then desc = .Fields("nomesocietà").Value
                End If
            End If

            .Close()
        End With
        Return desc
    End Function
    ''' <summary>
    ''' Returns idconto from the tabellacontiutilifatture row with id 1. That row must exist,
    ''' because the field is read with no EOF check and there is no error handler, so an empty
    ''' result raises to the caller.
    ''' </summary>
    Public Function F_contoVendite() As Integer
        Dim rcdIva2 As New ADODB.Recordset
        Dim valore As Integer = 0
        With rcdIva2
            .Open("select * from tabellacontiutilifatture where id=1", cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            If IsNt(.Fields("idconto").Value) = False Then valore = .Fields("idconto").Value
            .Close()

        End With
        Return valore
    End Function
    ''' <summary>
    ''' Same read as F_contoVendite for row id 2, with the same requirement that the row exists.
    ''' </summary>
    Public Function F_contoFatturaSpese() As Integer
        Dim rcdIva2 As New ADODB.Recordset
        Dim valore As Integer = 0
        With rcdIva2
            .Open("select * from tabellacontiutilifatture where id=2", cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            If IsNt(.Fields("idconto").Value) = False Then valore = .Fields("idconto").Value
            .Close()

        End With
        Return valore
    End Function
    ''' <summary>
    ''' Row id 3 of tabellacontiutilifatture, with the same precondition.
    ''' </summary>
    Public Function F_contoSpeseIncasso() As Integer
        Dim rcdIva2 As New ADODB.Recordset
        Dim valore As Integer = 0
        With rcdIva2
            .Open("select * from tabellacontiutilifatture where id=3", cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            If IsNt(.Fields("idconto").Value) = False Then valore = .Fields("idconto").Value
            .Close()

        End With
        Return valore
    End Function
    ''' <summary>
    ''' Row id 4 of tabellacontiutilifatture, with the same precondition.
    ''' </summary>
    Public Function F_contoSpeseSpedizione() As Integer
        Dim rcdIva2 As New ADODB.Recordset
        Dim valore As Integer = 0
        With rcdIva2
            .Open("select * from tabellacontiutilifatture where id=4", cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            If IsNt(.Fields("idconto").Value) = False Then valore = .Fields("idconto").Value
            .Close()

        End With
        Return valore
    End Function
    ''' <summary>
    ''' Row id 6 of tabellacontiutilifatture. None of these functions reads id 5.
    ''' </summary>
    Public Function F_contoRitenuteCollaborazioni() As Integer
        Dim rcdIva2 As New ADODB.Recordset
        Dim valore As Integer = 0
        With rcdIva2
            .Open("select * from tabellacontiutilifatture where id=6", cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

            If IsNt(.Fields("idconto").Value) = False Then valore = .Fields("idconto").Value
            .Close()

        End With
        Return valore
    End Function
    ''' <summary>
    ''' Row id 7 of tabellacontiutilifatture, with the same precondition.
    ''' </summary>
    Public Function F_contoRivalsaINPS() As Integer
        Dim rcdIva2 As New ADODB.Recordset
        Dim valore As Integer = 0
        With rcdIva2
            .Open("select * from tabellacontiutilifatture where id=7", cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

            If IsNt(.Fields("idconto").Value) = False Then valore = .Fields("idconto").Value
            .Close()

        End With
        Return valore
    End Function
    ''' <summary>
    ''' Returns True unless the treatment row exists and its tipo differs from 2. A rejected
    ''' argument or an unknown id therefore also counts as True.
    ''' </summary>
    Public Function ImponibileIva(ByRef Trattamento As Integer) As Boolean
        ImponibileIva = True
        Dim rcdIva2 As New ADODB.Recordset

        If IsNt(Trattamento) = True Then Exit Function
        sqlS = "select * from ivatrattamento where idautonumber = " & Trattamento

        rcdIva2.Open(sqlS, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

        If rcdIva2.EOF = False Then
            ' For example, a treatment with tipo 2 gives True, while one with tipo 4 gives False.
            If rcdIva2.Fields("tipo").Value = 2 Then
                ImponibileIva = True
            Else
                ImponibileIva = False
            End If

        End If
        rcdIva2.Close()

    End Function
    ''' <summary>
    ''' Returns the contact's IdTraIva. The result is 0 for a rejected id and 2 when the contact
    ''' does not exist.
    ''' </summary>
    Public Function TrattIva(ByRef C_Cliente As Integer) As Integer
        Dim RcdIva As ADODB.Recordset
        RcdIva = New ADODB.Recordset
        TrattIva = 0
        If IsNt(C_Cliente) = True Then Exit Function
        sqlS = "select idtraiva from contatti where idcontatto = " & C_Cliente

        RcdIva.Open(sqlS, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

        If RcdIva.EOF = False Then
            ' The value is assigned with no IsNt check and no error handler, so a contact row with
            ' a Null IdTraIva raises a conversion error to the caller.
            TrattIva = RcdIva.Fields("IdTraIva").Value
        Else
            TrattIva = 2
        End If
        RcdIva.Close()

    End Function
    ''' <summary>
    ''' Reads IdTipo from the first IvaAliquotaStandard row, defaulting to 2. Errors are skipped
    ''' from before Open, so a missing table or a Null field also leaves 2.
    ''' </summary>
    Public Function Id_TraIvaStandard() As Integer


        Dim RcdIva2 As New ADODB.Recordset
        Id_TraIvaStandard = 2
        With RcdIva2
            On Error Resume Next
            .Open("select * from IvaAliquotaStandard  ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(RcdIva2.Fields("IdTipo").Value) = False Then Id_TraIvaStandard = RcdIva2.Fields("IdTipo").Value
            End If
            .Close()
        End With

    End Function
    ''' <summary>
    ''' Same pattern as Id_TraIvaStandard, but it reads IvaTraCorrispettivi, with the same default
    ''' of 2.
    ''' </summary>
    Public Function F_TraivaCorr() As Integer

        Dim RcdIva2 As New ADODB.Recordset
        F_TraivaCorr = 2
        With RcdIva2
            On Error Resume Next
            .Open("select * from IvaTraCorrispettivi  ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(RcdIva2.Fields("IdTipo").Value) = False Then F_TraivaCorr = RcdIva2.Fields("IdTipo").Value
            End If
            .Close()
        End With

    End Function
    ''' <summary>
    ''' Reads Aliquota from the same IvaAliquotaStandard row used by Id_TraIvaStandard, defaulting
    ''' to 21 when nothing can be read.
    ''' </summary>
    Public Function Id_AliquotaStandard() As Integer


        Dim RcdIva2 As New ADODB.Recordset
        Id_AliquotaStandard = 21
        With RcdIva2
            On Error Resume Next
            .Open("select * from IvaAliquotaStandard  ", cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(RcdIva2.Fields("Aliquota").Value) = False Then Id_AliquotaStandard = RcdIva2.Fields("Aliquota").Value
            End If
            .Close()
        End With

    End Function

    ''' <summary>
    ''' Returns the Aliquota of a treatment only when its type's sigla is I, P or F; any other sigla
    ''' gives 0. The join on tipo means a treatment whose tipo has no IvaTipoTrattamento row is
    ''' treated as not found.
    ''' </summary>
    Public Function AliquotaIva(ByRef Trattamento As Double) As Integer
        AliquotaIva = 0
        On Error Resume Next
        Dim RcdIva2 As ADODB.Recordset
        RcdIva2 = New ADODB.Recordset
        If IsNt(Trattamento) = True Then Exit Function

        sqlS = "SELECT Aliquota, IvaTipoTrattamento.sigla "
        sqlS = sqlS & " From IvaTrattamento "
        sqlS = sqlS & " inner join IvaTipoTrattamento on"
        sqlS = sqlS & " IvaTipoTrattamento.tipo = ivatrattamento.tipo"


        sqlS = sqlS & " where IvaTrattamento.idautonumber =" & Trattamento

        RcdIva2.Open(sqlS, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

        ' And evaluates both sides, so Sigla is read even at EOF. The error this raises is
        ' absorbed by On Error Resume Next, and either branch then leaves the result at 0.
        If RcdIva2.EOF = False And (RcdIva2.Fields("Sigla").Value = "I" Or RcdIva2.Fields("Sigla").Value = "P" Or RcdIva2.Fields("Sigla").Value = "F") Then
            AliquotaIva = RcdIva2.Fields("Aliquota").Value
        Else
            AliquotaIva = 0

        End If
        RcdIva2.Close()

    End Function

    ''' <summary>
    ''' Same join and sigla test as AliquotaIva, but it returns the Articolo column.
    ''' </summary>
    Public Function ArticoloIva(ByRef Trattamento As Double) As String
        ' The function returns String, so this zero becomes the text "0". Rejected, unknown or non
        ' I/P/F treatments all return "0".
        ArticoloIva = 0
        On Error Resume Next
        Dim RcdIva2 As ADODB.Recordset
        RcdIva2 = New ADODB.Recordset
        If IsNt(Trattamento) = True Then Exit Function

        sqlS = "SELECT * "
        sqlS = sqlS & " From IvaTrattamento "
        sqlS = sqlS & " inner join IvaTipoTrattamento on"
        sqlS = sqlS & " IvaTipoTrattamento.tipo = ivatrattamento.tipo"


        sqlS = sqlS & " where IvaTrattamento.idautonumber =" & Trattamento

        RcdIva2.Open(sqlS, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

        If RcdIva2.EOF = False And (RcdIva2.Fields("Sigla").Value = "I" Or RcdIva2.Fields("Sigla").Value = "P" Or RcdIva2.Fields("Sigla").Value = "F") Then
            ArticoloIva = RcdIva2.Fields("Articolo").Value
        Else
            ArticoloIva = 0

        End If

        RcdIva2.Close()

    End Function
    ''' <summary>
    ''' Returns the QuotaDetrazione of a treatment, defaulting to 100 for a rejected argument or an
    ''' unknown id. Under On Error Resume Next, a failed conversion of the field also leaves 100.
    ''' </summary>
    Public Function QuotaDetr(ByRef Trattamento As Double) As Integer
        QuotaDetr = 100
        On Error Resume Next
        Dim RcdIva2 As ADODB.Recordset
        RcdIva2 = New ADODB.Recordset
        If IsNt(Trattamento) = True Then Exit Function

        sqlS = "SELECT QuotaDetrazione "
        sqlS = sqlS & " From IvaTrattamento "
        sqlS = sqlS & " where IvaTrattamento.idautonumber =" & Trattamento

        RcdIva2.Open(sqlS, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        If RcdIva2.EOF = False Then QuotaDetr = RcdIva2.Fields("quotadetrazione").Value
        RcdIva2.Close()

    End Function
    ''' <summary>
    ''' Returns the idautonumber of the first ivatrattamento row with tipo 4 and articolo 10, or 0
    ''' when there is none or the query fails.
    ''' </summary>
    Public Function id_TraivaEsente10() As Integer
        id_TraivaEsente10 = 0
        On Error Resume Next
        Dim RcdIva2 As New ADODB.Recordset
        With RcdIva2

            .Open("select * from ivatrattamento where tipo = 4 and articolo = 10 ", cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                id_TraivaEsente10 = RcdIva2.Fields("IdAutonumber").Value

            End If
            .Close()

        End With

    End Function
    ''' <summary>
    ''' Same search with tipo 5 and articolo 15, and the same 0 default.
    ''' </summary>
    Public Function id_TraivaEscluso15() As Integer
        id_TraivaEscluso15 = 0
        On Error Resume Next
        Dim RcdIva2 As New ADODB.Recordset
        With RcdIva2

            .Open("select * from ivatrattamento where tipo = 5 and articolo = 15 ", cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                id_TraivaEscluso15 = RcdIva2.Fields("IdAutonumber").Value

            End If
            .Close()

        End With

    End Function

    ''' <summary>
    ''' Reads idconto from ivaTabellaContiUtili row id 1. Errors are skipped throughout, so an empty
    ''' result or a Null field returns 0.
    ''' </summary>
    Public Function F_IvaAcuisti() As Integer
        Dim RcdIva2 As New ADODB.Recordset
        F_IvaAcuisti = 0
        On Error Resume Next
        sqlS = "SELECT idconto FROM ivaTabellaContiUtili"
        sqlS = sqlS & " where id = 1"
        RcdIva2.Open(sqlS, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        ' On an empty recordset MoveFirst raises an error, which the handler above skips, and the
        ' next field read fails the same way.
        RcdIva2.MoveFirst()
        If IsNt(RcdIva2.Fields("idconto").Value) = False Then F_IvaAcuisti = RcdIva2.Fields("idconto").Value
        RcdIva2.Close()

    End Function
    ''' <summary>
    ''' Row id 2 of the same table, but with no error handler. An empty result makes MoveFirst raise
    ''' to the caller, so the row must exist.
    ''' </summary>
    Public Function F_IvaVendite() As Integer
        Dim rcdIva2 As New ADODB.Recordset
        F_IvaVendite = 0
        sqlS = "SELECT idconto FROM ivaTabellaContiUtili"
        sqlS = sqlS & " where id = 2"
        rcdIva2.Open(sqlS, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        rcdIva2.MoveFirst()
        If IsNt(rcdIva2.Fields("idconto").Value) = False Then F_IvaVendite = rcdIva2.Fields("idconto").Value
        rcdIva2.Close()


    End Function
    ''' <summary>
    ''' Returns the idautonumber of the first ivatrattamento row with tipo 98, using the shared
    ''' RcdIva and the query text in TblInput. The local conn is created but never opened or used.
    ''' </summary>
    Public Function Tipo_IvaND() As Double
        Tipo_IvaND = 0
        Dim conn As ADODB.Connection
        conn = New ADODB.Connection
        TblInput = "Select * from ivatrattamento where tipo = 98"
        RcdIva.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        ' The handler starts after Open, so a failing query still raises to the caller. Reading a
        ' field at EOF is skipped instead, leaving 0, and Close still runs.
        On Error Resume Next
        Tipo_IvaND = RcdIva.Fields("IdAutonumber").Value
        RcdIva.Close()
    End Function
    ''' <summary>
    ''' Same as Tipo_IvaND, but for tipo 97, again through the shared RcdIva.
    ''' </summary>
    Public Function Tipo_IvaPD() As Double
        Tipo_IvaPD = 0
        Dim conn As ADODB.Connection
        conn = New ADODB.Connection
        TblInput = "Select * from ivatrattamento where tipo = 97"
        RcdIva.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        On Error Resume Next
        Tipo_IvaPD = RcdIva.Fields("IdAutonumber").Value
        RcdIva.Close()
    End Function
    ''' <summary>
    ''' Same as Tipo_IvaND, but for tipo 99. It must not run while another Tipo_ call holds RcdIva
    ''' open.
    ''' </summary>
    Public Function Tipo_Iva() As Double
        Tipo_Iva = 0
        Dim conn As ADODB.Connection
        conn = New ADODB.Connection
        TblInput = "Select * from ivatrattamento where tipo = 99"
        RcdIva.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        On Error Resume Next
        Tipo_Iva = RcdIva.Fields("IdAutonumber").Value
        RcdIva.Close()
    End Function

End Module
