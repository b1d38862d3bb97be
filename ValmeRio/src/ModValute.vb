' Maintains currency data through ADO recordsets on the shared connection cn. It trims currency
' descriptions and cuts IsoValuta codes to three characters in two exchange tables. It reads a
' project's InfoEuro flag and copies ISO codes from a per-machine import table into matching
' countries.
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum

Module ModValute

    ''' <summary>
    ''' Null descriptions are skipped; every other row is written back with Update, even when
    ''' trimming changes nothing.
    ''' </summary>
    Public Sub AggiornaDescrizioniValute()
        With rrcd1
            .Open("valute", cn, adOpenKeyset, adLockPessimistic)
            While Not .EOF
                If Not IsDBNull(.Fields("descrizione").Value) Then
                    .Fields("descrizione").Value = Trim(.Fields("descrizione").Value)
                    .Update()
                End If
                .MoveNext()
            End While
            .Close()
        End With

        ' LIKE here has no wildcards, so only rows whose code is exactly euro keep their full
        ' text.
        sql = "UPDATE    CambiInfoEuro Set IsoValuta = left$(IsoValuta, 3) WHERE     (NOT (IsoValuta LIKE N'euro'))"
        EseguiSqlComm(sql)

        sql = "UPDATE    cambiUIC Set IsoValuta = left$(IsoValuta, 3) WHERE (NOT (IsoValuta LIKE N'euro'))"
        EseguiSqlComm(sql)

    End Sub
    Public Function F_UsaInforEuro(ByRef C_Progetto As Double) As Boolean

        ' False is returned when IsNt flags the id or no progetti row matches; only an InfoEuro
        ' value of -1 gives True.
        F_UsaInforEuro = False
        If IsNt(C_Progetto) Then
            Exit Function
        Else
            Dim Rs1 As New ADODB.Recordset
            With Rs1
                .Open("select * from progetti where id = " & C_Progetto, cn, adOpenKeyset, adLockPessimistic)
                If Not .EOF Then
                    If .Fields("InfoEuro").Value = -1 Then
                        F_UsaInforEuro = True
                    End If
                End If
                .Close()
            End With
        End If
    End Function


    Public Sub AggiornaValutaStato()
        Dim rs_conv As New ADODB.Recordset
        Dim rs_stato As New ADODB.Recordset

        ' With Resume Next, failures are passed over; the state check stops only when the import
        ' table failed to open.
        On Error Resume Next
        cn_temp.Close()
        cn_temp.Open(ApriDbSede.S_C_Temp)

        rs_conv.Open("InforEuro" & ApriDbSede.NomePc, cn)
        If rs_conv.State = ADODB.ObjectStateEnum.adStateClosed Then Exit Sub
        While Not rs_conv.EOF
            sql = "select "
            sql = sql & vbCrLf & " * from stati"
            sql = sql & vbCrLf & " where "
            ' Quotes in col001 are doubled; the country name matches by substring, and only the
            ' first matching row is updated.
            sql = sql & vbCrLf & " descstato like '%" & Replace(rs_conv("col001").Value & "", "'", "''") & "%'"
            rs_stato.Open(sql, cn, adOpenKeyset, adLockPessimistic)
            If Not rs_stato.EOF Then
                ' Stringa ends holding the last processed name, from stati when matched, else from
                ' col001.
                ApriDbSede.Stringa = rs_stato("DescStato").Value

                rs_stato("IsoValuta").Value = Trim(rs_stato("IsoValuta").Value)
                rs_stato("IsoValuta").Value = Trim(rs_conv("col003").Value)
                rs_stato.Update()
            Else
                ApriDbSede.Stringa = rs_conv("col001").Value & ""

            End If

            ' Closing lets rs_stato reopen for the next import row.
            rs_stato.Close()
            rs_conv.MoveNext()

        End While
        rs_conv.Close()

    End Sub

End Module
