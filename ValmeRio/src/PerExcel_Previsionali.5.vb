' Builds and runs aggregate queries over the Partitadoppia table, each returning one summed euro
' amount for an account, optionally narrowed by administrative site, currency and reporting
' project. F_DebitoMese and F_PagatoMese total withdrawals and deposits for one calendar month.
' F_PagatoAnno totals deposits for a calendar year, leaving out transactions that touch
' Id_contoChiusuraP(). F_AperturaConto returns the opening amount as of 1 January of the year. All
' four build their statement in the shared sql variable, use DaComo for date bounds, and read
' through the shared recordset rc on connection cn, closing it before returning, so one call must
' finish before the next starts.
Partial Module PerExcel_Previsionali

    ''' <summary>
    ''' Sums EuroPrelievi for the account over every day of month Mese of year Anno. Each optional
    ''' filter is appended only when IsNt returns False for its value.
    ''' </summary>
    Function F_DebitoMese(ByRef C_Conto As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta As Double, ByRef C_ProgettoRendiconto As Double, ByRef Mese As Integer, ByRef Anno As Integer) As Double
        Dim P As Double

        P = 0
        sql = "Select SUM(EuroPrelievi) AS Pagato from Partitadoppia P "
        sql = sql & vbCrLf & " where idconto =" & C_Conto
        If IsNt(C_SedeAmm) = False Then
            sql = sql & vbCrLf & " and  IdSedeAmm =" & C_SedeAmm
        End If
        If IsNt(C_Valuta) = False Then
            sql = sql & vbCrLf & " and  idValuta =" & C_Valuta
        End If
        If IsNt(C_ProgettoRendiconto) = False Then
            sql = sql & vbCrLf & " and IdProgettorendiconto=" & C_ProgettoRendiconto
        End If
        sql = sql & vbCrLf & " and"
        DaComo = DateSerial(Anno, Mese, 1)
        sql = sql & vbCrLf & "   datatransazione between " & StringaData(DaComo) & " and "
        ' Day 0 of the following month rolls back to the last day of Mese. Mese=2 gives
        ' DateSerial(Anno,3,0), the last day of February (28 or 29), and Mese=12 gives
        ' DateSerial(Anno,13,0), which is 31 December of Anno.
        DaComo = DateSerial(Year(DaComo), Month(DaComo) + 1, 0)
        sql = sql & StringaData(DaComo)

        ' Group By lists IdConto plus only the columns that were also filtered on, each pinned to
        ' one value by the where clause, so at most one row comes back. Columns left unfiltered
        ' are summed across all their values.
        sql = sql & vbCrLf & " Group By "
        sql = sql & vbCrLf & " IdConto "
        If IsNt(C_ProgettoRendiconto) = False Then
            sql = sql & vbCrLf & ", IdProgettorendiconto "
        End If
        If IsNt(C_SedeAmm) = False Then
            sql = sql & vbCrLf & ", IdSedeAmm "
        End If
        If IsNt(C_Valuta) = False Then
            sql = sql & vbCrLf & ", idValuta"
        End If


        With rc
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' No matching rows leaves EOF true, and SUM over no rows is NULL; both cases keep P at
            ' 0.
            If Not .EOF Then
                If Not IsDBNull(rc("Pagato").Value) Then
                    P = rc("Pagato").Value
                End If
            End If

            .Close()
        End With
        Return P
    End Function
    ''' <summary>
    ''' Returns the opening amount of the account for year Anno, choosing one of three query shapes
    ''' by comparing F_DataEsercizio() with 1 January of Anno.
    ''' </summary>
    Function F_AperturaConto(ByRef C_Conto As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta As Double, ByRef C_ProgettoRendiconto As Double, ByRef Mese As Integer, ByRef Anno As Integer) As Double
        Dim P As Double
        P = 0

        DaComo = DateSerial(Anno, 1, 1)
        ' When the exercise date is exactly 1 January of Anno, only withdrawals dated that day
        ' count. They must also come from transactions that post a line to Id_contoApertura(),
        ' matched on numerotransazione and idsede.
        If F_DataEsercizio() = DaComo Then
            sql = "Select SUM(Europrelievi) AS Pagato from Partitadoppia P "
            sql = sql & vbCrLf & " where idconto =" & C_Conto
            If IsNt(C_SedeAmm) = False Then
                sql = sql & vbCrLf & " and  IdSedeAmm =" & C_SedeAmm
            End If
            If IsNt(C_Valuta) = False Then
                sql = sql & vbCrLf & " and  idValuta =" & C_Valuta
            End If
            If IsNt(C_ProgettoRendiconto) = False Then
                sql = sql & vbCrLf & " and IdProgettorendiconto=" & C_ProgettoRendiconto
            End If
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & "   datatransazione =  " & StringaData(DaComo)

            sql = sql & vbCrLf & " and exists (Select idconto from partitadoppia B"
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.numerotransazione =  p.numerotransazione"
            sql = sql & vbCrLf & " and B.idsede =  p.idsede)"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & "))  "
        Else
            ' An exercise date later than 1 January of Anno builds the same opening-transaction
            ' query as the branch above.
            If F_DataEsercizio() > DaComo Then
                sql = "Select SUM(Europrelievi) AS Pagato from Partitadoppia P "
                sql = sql & vbCrLf & " where idconto =" & C_Conto
                If IsNt(C_SedeAmm) = False Then
                    sql = sql & vbCrLf & " and  IdSedeAmm =" & C_SedeAmm
                End If
                If IsNt(C_Valuta) = False Then
                    sql = sql & vbCrLf & " and  idValuta =" & C_Valuta
                End If
                If IsNt(C_ProgettoRendiconto) = False Then
                    sql = sql & vbCrLf & " and IdProgettorendiconto=" & C_ProgettoRendiconto
                End If
                sql = sql & vbCrLf & " and"
                sql = sql & vbCrLf & "   datatransazione =  " & StringaData(DaComo)

                sql = sql & vbCrLf & " and exists (Select idconto from partitadoppia B"
                sql = sql & vbCrLf & "  WHERE"
                sql = sql & vbCrLf & " (B.numerotransazione =  p.numerotransazione"
                sql = sql & vbCrLf & " and B.idsede =  p.idsede)"
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
                sql = sql & vbCrLf & "))  "

            Else
                ' An exercise date earlier than 1 January of Anno takes the net balance,
                ' withdrawals minus deposits, of every entry from F_DataEsercizio() through 1
                ' January of Anno inclusive, without the opening-account restriction.
                sql = "Select SUM(Europrelievi-EuroDepositi) AS Pagato from Partitadoppia P "
                sql = sql & vbCrLf & " where idconto =" & C_Conto
                If IsNt(C_SedeAmm) = False Then
                    sql = sql & vbCrLf & " and  IdSedeAmm =" & C_SedeAmm
                End If
                If IsNt(C_Valuta) = False Then
                    sql = sql & vbCrLf & " and  idValuta =" & C_Valuta
                End If
                If IsNt(C_ProgettoRendiconto) = False Then
                    sql = sql & vbCrLf & " and IdProgettorendiconto=" & C_ProgettoRendiconto
                End If
                sql = sql & vbCrLf & " and"
                sql = sql & vbCrLf & "   datatransazione between  " & StringaData(F_DataEsercizio()) & " and " & StringaData(DaComo)
            End If
        End If
        ' The grouping is shared by all three branches and follows the same one-row rule as
        ' F_DebitoMese.
        sql = sql & vbCrLf & " Group By "
        sql = sql & vbCrLf & " IdConto "
        If IsNt(C_ProgettoRendiconto) = False Then
            sql = sql & vbCrLf & ", IdProgettorendiconto "
        End If
        If IsNt(C_SedeAmm) = False Then
            sql = sql & vbCrLf & ", IdSedeAmm "
        End If
        If IsNt(C_Valuta) = False Then
            sql = sql & vbCrLf & ", idValuta"
        End If


        With rc
            ' Any error while opening or reading the recordset is shown in a message box, and
            ' Resume Next continues with the statement after the one that failed.
            On Error GoTo errore
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(rc("Pagato").Value) Then
                    P = rc("Pagato").Value
                End If
            End If

            .Close()
        End With
        Return P
errore:
        MsgBox(Err.Description)
        Resume Next
        Return P
    End Function
    ''' <summary>
    ''' Deposit-side counterpart of F_DebitoMese: sums EuroDepositi for the account over month Mese
    ''' of Anno with the same optional filters and grouping, and returns 0 when nothing matches.
    ''' </summary>
    Function F_PagatoMese(ByRef C_Conto As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta As Double, ByRef C_ProgettoRendiconto As Double, ByRef Mese As Integer, ByRef Anno As Integer) As Double
        Dim P As Double
        P = 0

        sql = "Select SUM(EuroDepositi) AS Pagato from Partitadoppia P "
        sql = sql & vbCrLf & " where idconto =" & C_Conto
        If IsNt(C_SedeAmm) = False Then
            sql = sql & vbCrLf & " and  IdSedeAmm =" & C_SedeAmm
        End If
        If IsNt(C_Valuta) = False Then
            sql = sql & vbCrLf & " and  idValuta =" & C_Valuta
        End If
        If IsNt(C_ProgettoRendiconto) = False Then
            sql = sql & vbCrLf & " and IdProgettorendiconto=" & C_ProgettoRendiconto
        End If

        sql = sql & vbCrLf & " and"
        DaComo = DateSerial(Anno, Mese, 1)
        sql = sql & vbCrLf & "   datatransazione between " & StringaData(DaComo) & " and "
        ' Day 0 of the next month is the last day of Mese, so the between range covers the whole
        ' month inclusive.
        DaComo = DateSerial(Year(DaComo), Month(DaComo) + 1, 0)
        sql = sql & StringaData(DaComo)
        sql = sql & vbCrLf & " Group By "
        sql = sql & vbCrLf & " IdConto "
        If IsNt(C_ProgettoRendiconto) = False Then
            sql = sql & vbCrLf & ", IdProgettorendiconto "
        End If
        If IsNt(C_SedeAmm) = False Then
            sql = sql & vbCrLf & ", IdSedeAmm "
        End If
        If IsNt(C_Valuta) = False Then
            sql = sql & vbCrLf & ", idValuta"
        End If

        With rc
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(rc("Pagato").Value) Then
                    P = rc("Pagato").Value
                End If
            End If

            .Close()
        End With
        Return P
    End Function
    ''' <summary>
    ''' Sums EuroDepositi for the account from 1 January to 31 December of Anno, both ends
    ''' inclusive, with the same optional filters as the monthly functions.
    ''' </summary>
    Function F_PagatoAnno(ByRef C_Conto As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta As Double, ByRef C_ProgettoRendiconto As Double, ByRef Mese As Integer, ByRef Anno As Integer) As Double
        Dim P As Double
        P = 0

        sql = "Select SUM(EuroDepositi) AS Pagato from Partitadoppia P "
        sql = sql & vbCrLf & " where idconto =" & C_Conto
        If IsNt(C_SedeAmm) = False Then
            sql = sql & vbCrLf & " and  IdSedeAmm =" & C_SedeAmm
        End If
        If IsNt(C_Valuta) = False Then
            sql = sql & vbCrLf & " and  idValuta =" & C_Valuta
        End If
        If IsNt(C_ProgettoRendiconto) = False Then
            sql = sql & vbCrLf & " and IdProgettorendiconto=" & C_ProgettoRendiconto
        End If
        sql = sql & vbCrLf & " and"
        DaComo = DateSerial(Anno, 1, 1)
        sql = sql & vbCrLf & "   datatransazione between " & StringaData(DaComo) & " and "
        DaComo = DateSerial(Year(DaComo), 12, 31)
        sql = sql & StringaData(DaComo)
        ' Any transaction with a line on Id_contoChiusuraP(), matched by numerotransazione and
        ' idsede, is excluded as a whole, so its deposits are left out of the yearly total.
        sql = sql & vbCrLf & " and not exists (Select idconto from partitadoppia B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.numerotransazione =  p.numerotransazione"
        sql = sql & vbCrLf & " and B.idsede =  p.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "))  "
        sql = sql & vbCrLf & " Group By "
        sql = sql & vbCrLf & " IdConto "
        If IsNt(C_ProgettoRendiconto) = False Then
            sql = sql & vbCrLf & ", IdProgettorendiconto "
        End If
        If IsNt(C_SedeAmm) = False Then
            sql = sql & vbCrLf & ", IdSedeAmm "
        End If
        If IsNt(C_Valuta) = False Then
            sql = sql & vbCrLf & ", idValuta"
        End If


        With rc
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' As in the other functions, a missing row or a NULL sum leaves P at 0.
            If Not .EOF Then
                If Not IsDBNull(rc("Pagato").Value) Then
                    P = rc("Pagato").Value
                End If
            End If

            .Close()
        End With
        Return P
    End Function
End Module
