Namespace Global.ExceptionManager

    ''' <summary>
    ''' Tells the user about an error that the add-in caught.
    ''' </summary>
    Public Class UnhandledExceptionManager

        ''' <summary>When False, the report goes to the trace listeners and no dialog opens.</summary>
        Public Shared DisplayDialog As Boolean

        Public Shared Sub ExceptionHandler(ByVal ex As Exception, ByVal whatHappened As String, _
                                           ByVal userImpact As String, ByVal whatToDo As String)
            Dim report As String = whatHappened & vbCrLf & vbCrLf & userImpact & vbCrLf & whatToDo & _
                                   vbCrLf & vbCrLf & ex.GetType().Name & ": " & ex.Message
            If DisplayDialog Then
                MessageBox.Show(report, callanex.AppSettings.AppProduct, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                Trace.WriteLine(report & vbCrLf & ex.ToString())
            End If
        End Sub

    End Class

End Namespace
