' Three helpers share the open ADODB connection cn, and each opens and closes its own recordset.
' One finds or adds a flagfatto row by description and sets its SiNo flag to True. Another reports
' whether an account's TipoAnagrafica row has mastro 4. The last builds the next badge code from a
' two-letter type prefix, a two-digit site and a five-digit sequence.
Imports ADODB

Partial Module funzioni_leggi_conto_fornitori
    Sub F_EseguoSP(ByRef Stringa)
        Dim RsTemp As Recordset
        If IsNt(Stringa) Then
        Else
            RsTemp = New Recordset
            ' Single quotes are doubled so the text fits inside the SQL literal; LIKE still treats
            ' % and _ in it as wildcards.
            RsTemp.Open("select * from flagfatto where Descrizione like '" & Replace(Stringa, "'", "''") & "'", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' With no matching row a new one is added; in both cases SiNo is set to True.
            If RsTemp.EOF Then
                RsTemp.AddNew()
                RsTemp("descrizione").Value = Stringa
            End If
            RsTemp("SiNo").Value = True
            RsTemp.Update()
            RsTemp.Close()
            RsTemp = Nothing
        End If
    End Sub
    Public Function F_ContoDebitoAanagrafica(ByVal C_Conto As Double) As Boolean
        Dim Rstemp As Recordset
        F_ContoDebitoAanagrafica = False
        ' Any error is skipped, so a failing query leaves the result False.
        On Error Resume Next
        If IsNt(C_Conto) Then
        Else
            Rstemp = New Recordset
            Rstemp.Open("select idconto from  TipoAnagrafica where idconto = " & C_Conto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not Rstemp.EOF Then
                If Rstemp("idmastro").Value = 4 Then
                    F_ContoDebitoAanagrafica = True
                End If
            End If
            Rstemp.Close()
            Rstemp = Nothing
        End If
    End Function
    Public Function F_NewBadgeTemp(C_tipo_contatto As Double, ByVal c_sede As Double) As String
        Dim txt_badge As String
        Dim Rstemp As Recordset
        Dim SiglaAnagrafe As String
        F_NewBadgeTemp = ""
        If IsNt(C_tipo_contatto) Then
        Else
            If IsNt(c_sede) Then
            Else
                txt_badge = ""
                Rstemp = New Recordset
                SiglaAnagrafe = CaricaValore("tipoanagrafica", "tipoanagrafe", "idtipoanagrafica", C_tipo_contatto)
                ' For example, sigla "FORN" and sede 3 give the prefix "FO03".
                txt_badge = Left(SiglaAnagrafe, 2)
                txt_badge = txt_badge & Format(c_sede, "00")
                Rstemp.Open("select max(badge) as Massimo from contatti where badge like '" & txt_badge & "%'", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' Max without GROUP BY returns one row; when no badge matches its value is null
                ' and the sequence starts at 1.
                If Not Rstemp.EOF Then
                    Dim x As Integer
                    x = 0
                    If Not IsNt(Rstemp("Massimo").Value) Then
                        ' The sequence is the last five characters plus one: "FO0300041" gives x =
                        ' 42.
                        x = Right(Trim(Rstemp("Massimo").Value), 5) + 1
                    Else
                        x = CStr(1)
                    End If
                    txt_badge = txt_badge & FormatIntZero(x, 5, "0")
                End If
                Rstemp.Close()
                Rstemp = Nothing
                ' Still empty when the type or the site is null.
                F_NewBadgeTemp = txt_badge
            End If
        End If
    End Function
End Module
