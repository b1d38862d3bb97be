' Shortens touching periods in CambiUn. A row whose Fine equals the Inizio of another row with the
' same IsoValuta has Fine moved back by one. Rows with Inizio equal to Fine, or starting on or
' after the StringaData cutoff, are left unchanged. Only the UPDATE is executed, on cn.
Partial Module NuovaApplCambi
    Public Sub RiparaCambiUN()
        sql = " SELECT IsoValuta, Inizio, Fine, Fine - 1 FROM CambiUN CU"
        sql = sql & vbCrLf & " WHERE EXists (SELECT Inizio FROM CambiUn "
        sql = sql & vbCrLf & " where IsoValuta = CU.IsoValuta and Inizio = CU.Fine)"
        sql = sql & vbCrLf & " ORDER By IsoValuta, Inizio"

        sql = " UPDATE CambiUn set Fine = Fine -1"
        sql = sql & vbCrLf & " WHERE EXists(SELECT CU.Inizio FROM CambiUn CU "
        sql = sql & vbCrLf & " where CU.IsoValuta = CambiUn.IsoValuta "
        sql = sql & vbCrLf & " AND NOT CU.ID = CambiUn.ID"
        sql = sql & vbCrLf & " And CU.Inizio = CambiUn.Fine)"
        sql = sql & vbCrLf & " And Not Inizio=Fine"
        sql = sql & vbCrLf & " And Inizio <" & StringaData("01/01/2014")

        cn.Execute(sql)

    End Sub

End Module
