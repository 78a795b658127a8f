Namespace Passwordstate

    Public Class Common

        ''' <summary>
        ''' The style block that each page writes into its head.
        ''' </summary>
        Public Shared Function ReturnCSSStyling() As String
            Return "<style type=""text/css"">body, input, select, td { font-family: Segoe UI, Arial, sans-serif; font-size: 13px; }</style>" & Environment.NewLine
        End Function

    End Class

End Namespace
