''' <summary>
''' Runs a hidden list form from the command line: the switches decide whether its XML export runs,
''' whether its driver-forcing flag is set, and whether it opens modally. With no arguments beyond
''' the program path, the window opens. Otherwise it opens only with "-visibile". If the form was
''' created, it is closed and disposed. The process then exits with 0, with 2 when the export
''' throws, or with 1 for any other exception.
''' </summary>
Module MStampanti

    <STAThread()> _
    Sub Main()
        Dim lEsitoChiamata As Integer = -1
        Dim lLastOption As Integer = -1
        Dim lVisibile As Boolean = False
        Dim lXMLFileName As String = Nothing
        Dim lForzaDriver As Boolean = False
        Dim lFLista As FLista = Nothing
        Dim lStato As Integer = 0
        Dim lParame As String
        Try
            '
            lFLista = New Stampanti.FLista
            lFLista.Visible = False
            '
            If Environment.GetCommandLineArgs().Count = 1 Then
                lVisibile = True
            Else
                lLastOption = -1
                ' The program path and unknown words fall to Case Else with lLastOption at -1 and
                ' are ignored. A trailing "-xml" sets no file name, so no export runs.
                For Each lParame In Environment.GetCommandLineArgs
                    Select Case lParame
                        Case "-visibile"
                            lVisibile = True
                            lLastOption = -1
                        Case "-forzadriver"
                            lForzaDriver = True
                            lLastOption = -1
                        Case "-xml"
                            ' This arms the next unmatched word as the file name, so "-xml
                            ' out.xml" sets lXMLFileName to "out.xml".
                            lLastOption = 0
                        Case Else
                            Select Case lLastOption
                                Case 0
                                    lXMLFileName = lParame
                                    lLastOption = -1
                            End Select
                    End Select
                Next
            End If
            lStato = 0
            '
            lFLista.ForzaDriver = lForzaDriver
            If lXMLFileName IsNot Nothing Then
                Try
                    lFLista.XMLExport(lXMLFileName)
                Catch ex As Exception
                    ' Exit code 2 means the export failed, but the window still opens if
                    ' requested.
                    lStato = 2
                End Try
            End If
            If lVisibile Then lFLista.ShowDialog()
            '
        Catch ex As Exception
            ' Cattura generale
            lStato = 1
        Finally
            '
            If lFLista IsNot Nothing Then
                ' Errors during cleanup are swallowed, so they cannot replace the exit code
                ' already chosen.
                Try
                    lFLista.Close()
                    lFLista.Dispose()
                Catch ex As Exception
                End Try
            End If
            '
        End Try
        Environment.ExitCode = lStato
        ' Environment.Exit ends the process with the same code even if other foreground threads
        ' are still running.
        Environment.Exit(lStato)
    End Sub

End Module
