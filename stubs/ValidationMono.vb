' Stand-in for what Mono's Windows Forms leaves out of ContainerControl.Validate() and of
' BindingSource.EndEdit(): Validate is "not yet implemented" there, and EndEdit does not pull the
' bound controls' values into the current row as .NET's CurrencyManager does. The program always calls
' Validate just before EndEdit, so this Validate does both: the active control's Validating and
' Validated events, then every binding of the window written to its row.
Imports System.ComponentModel
Imports System.Reflection

Partial Class Accueil

    Public Shadows Function Validate() As Boolean
        Dim c As Control = ActiveControl
        While TypeOf c Is ContainerControl AndAlso CType(c, ContainerControl).ActiveControl IsNot Nothing
            c = CType(c, ContainerControl).ActiveControl
        End While
        If c IsNot Nothing Then
            Dim annulation As New CancelEventArgs()
            GetType(Control).GetMethod("OnValidating", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, New Object() {annulation})
            If annulation.Cancel Then Return False
            GetType(Control).GetMethod("OnValidated", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, New Object() {EventArgs.Empty})
        End If
        EcrireLiaisons(Me)
        Return True
    End Function

    Private Shared Sub EcrireLiaisons(parent As Control)
        For Each c As Control In parent.Controls
            For Each b As Binding In c.DataBindings
                If b.DataSourceUpdateMode = DataSourceUpdateMode.Never OrElse b.BindingManagerBase Is Nothing OrElse b.BindingManagerBase.Count = 0 Then Continue For
                Dim ligne As DataRowView = TryCast(b.BindingManagerBase.Current, DataRowView)
                Dim valeur As Object = c.GetType().GetProperty(b.PropertyName).GetValue(c, Nothing)
                ' As .NET's formatter does, an empty text is written as a null value.
                If b.FormattingEnabled AndAlso ligne IsNot Nothing AndAlso (valeur Is Nothing OrElse Equals(valeur, "")) Then
                    ligne(b.BindingMemberInfo.BindingField) = DBNull.Value
                Else
                    Try
                        b.WriteValue()
                    Catch ex As Exception When TypeOf ex Is ArgumentException OrElse TypeOf ex Is FormatException
                        ' A text the column can't take is not written, as in .NET.
                    End Try
                End If
            Next
            EcrireLiaisons(c)
        Next
    End Sub
End Class
