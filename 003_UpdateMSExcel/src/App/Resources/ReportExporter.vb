' Runs an export as a fixed chain of modal dialogs, timing it and logging start and end lines into
' the shared ReportWriter.Lines buffer. Each dialog must return OK before the next one opens. Any
' other result leaves the Try early, so the function returns False and no report prompt appears.
' On success, or when an exception is caught, ReportWriter.ConfirmAndShowReport gets the outcome,
' and the user can choose to view the collected lines.
Option Strict Off

Namespace App.Resources
Public Class ReportExporter


    Public Shared Function RunExport() As Boolean
        Dim title As String
        Dim success As Boolean = False
        Dim result As DialogResult = DialogResult.Abort

        Dim startTime As DateTime = Now
        Dim endTime As DateTime = Now
        title = AppSettings.AppTitle
        Try

            ' Reset clears any lines left from an earlier run, so the report holds only this run's
            ' lines.
            ReportWriter.Lines.Reset()
            startTime = Now
            ReportWriter.Lines.Add(StringTable.ReadSegment17552() & title & StringTable.ReadSegment5160() & startTime & StringTable.ReadSegment17316())
            '-----------------
            Dim progressDialog As New ProgressForm
            result = progressDialog.ShowDialog
            If result <> DialogResult.OK Then
                progressDialog.Dispose()
                Exit Try
            End If
            progressDialog.Dispose()
            progressDialog = Nothing
            '-----------------
            Dim mainDialog As New MainForm
            result = mainDialog.ShowDialog
            If result <> DialogResult.OK Then
                mainDialog.Dispose()
                Exit Try
            End If
            mainDialog.Dispose()
            mainDialog = Nothing
            '-----------------
            Dim cancelled As Boolean = False
            Dim importDialog As New ImportForm
            result = importDialog.ShowDialog
            If result <> DialogResult.OK Then
                importDialog.Dispose()
                Exit Try
            End If
            importDialog.Dispose()
            importDialog = Nothing
            '-----------------
            cancelled = False

            If cancelled = True Then
                Call ReportWriter.ConfirmAndShowReport(False)
                success = False
                Exit Try
            End If
            endTime = Now
            ' Elapsed whole seconds are split with integer division and Mod, e.g. 125 seconds
            ' gives 2 minutes and 5 seconds; Right(..., 2) keeps only the last two characters of
            ' the seconds after a prefix is prepended.
            Dim seconds As Long = DateDiff(DateInterval.Second, startTime, endTime)
            Dim elapsed As String = PathFormatter.cam(Format(seconds \ 60, "")) & StringTable.ReadSegment17226() & PathFormatter.cam(Right(StringTable.ReadSegment136() & Format(seconds Mod 60, ""), 2)) & StringTable.ReadSegment17188()
            ReportWriter.Lines.Add(StringTable.ReadSegment17552() & title & StringTable.ReadSegment13678() & endTime & StringTable.ReadSegment16994() & elapsed & StringTable.ReadSegment17316())

            Call ReportWriter.ConfirmAndShowReport(True)
            success = True

        Catch
            Call ReportWriter.ConfirmAndShowReport(False)
            success = False
        End Try

        Return success
    End Function

End Class
End Namespace
