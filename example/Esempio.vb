''' <summary>
''' Does the host program's part: opens the dialog named on the command line, COPIACOMANDIPERCAD,
''' INCOLLADAGSTARCAD or PlanimetriePDF.
''' </summary>
Module Esempio
    Sub Main(Argomenti As String())
        Select Case UCase(Argomenti(0))
            Case "COPIACOMANDIPERCAD"
                Application.Run(New ELAB2DXF.COPIACOMANDIPERCAD())
            Case "INCOLLADAGSTARCAD"
                Application.Run(New ELAB2DXF.INCOLLADAGSTARCAD())
            Case "PLANIMETRIEPDF"
                Application.Run(New OK_GeoArchivio.PlanimetriePDF())
        End Select
    End Sub
End Module
