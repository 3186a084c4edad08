''' <summary>
''' Shows the installed printers in a read-only grid or writes them to an XML file, and both paths
''' rebuild the table through LeggiStampanti on every call. ForzaDriver must be set before the form
''' loads or XMLExport runs, because it decides whether paper-size and paper-source columns are
''' added and filled. A printer is marked as default when its name equals the PrinterName of a fresh
''' PrinterSettings.
''' </summary>
Public Class FLista
    Inherits Form

    Public Property ForzaDriver As Boolean
    Private ReadOnly mGriglia As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}

    Public Sub New()
        Text = "Stampanti"
        Controls.Add(mGriglia)
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        ' Binding happens on load rather than in the constructor, so a ForzaDriver value set after
        ' construction still takes effect.
        mGriglia.DataSource = LeggiStampanti()
    End Sub

    Public Sub XMLExport(pFileName As String)
        LeggiStampanti().WriteXml(pFileName)
    End Sub

    Private Function LeggiStampanti() As DataTable
        Dim lTabella As New DataTable("Stampante")
        Dim lNome As String
        Dim lDriver As PrinterSettings
        Dim lRiga As DataRow
        lTabella.Columns.Add("Nome")
        lTabella.Columns.Add("Predefinita", GetType(Boolean))
        If ForzaDriver Then
            lTabella.Columns.Add("Formati")
            lTabella.Columns.Add("Cassetti")
        End If
        Dim lPredefinita As String = New PrinterSettings().PrinterName
        For Each lNome In PrinterSettings.InstalledPrinters
            ' Values follow column order, so the second value fills Predefinita with the result of
            ' the name comparison.
            lRiga = lTabella.Rows.Add(lNome, lNome = lPredefinita)
            If ForzaDriver Then
                lDriver = New PrinterSettings With {.PrinterName = lNome}
                ' For example, sizes A4 and Letter become "A4; Letter", and the tests split on
                ' this same separator.
                lRiga("Formati") = String.Join("; ", lDriver.PaperSizes.Cast(Of PaperSize).Select(Function(f) f.PaperName))
                lRiga("Cassetti") = String.Join("; ", lDriver.PaperSources.Cast(Of PaperSource).Select(Function(c) c.SourceName))
            End If
        Next
        Return lTabella
    End Function

End Class
