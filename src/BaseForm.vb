Namespace Global.CDBurnerXP.Forms

    Public Class BaseForm
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Gives the text formatted with its arguments.
        ''' </summary>
        Public Shared Function FormatTranslation(ByVal text As String, ByVal ParamArray args() As Object) As String
            Return String.Format(text, args)
        End Function

    End Class

End Namespace
