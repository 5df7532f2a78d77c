Namespace Passwordstate

    Public Class Common

        ''' <summary>
        ''' Returns the CSS styling markup that pages write into their head.
        ''' </summary>
        Public Shared Function ReturnCSSStyling() As String
            Return "<style type=""text/css"">" & vbCrLf & "    body { font-family: Verdana, Arial, sans-serif; font-size: 12px; }" & vbCrLf & "</style>" & vbCrLf
        End Function

    End Class

End Namespace
