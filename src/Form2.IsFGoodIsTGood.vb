Partial Public Class Form2
    Inherits System.Windows.Forms.Form

#Region "*****************    Keygen verify     *****************"

    ''' <summary>
    ''' The key table for F holds no entry, so every code that starts with F is refused.
    ''' </summary>
    Private Function IsFGood(ByVal key As String, ByVal f As String) As Boolean
        Return IsInKeyTable(New String(999) {}, key, f)
    End Function

    ''' <summary>
    ''' The key table for T holds no entry, so every code that starts with T is refused.
    ''' </summary>
    Private Function IsTGood(ByVal key As String, ByVal f As String) As Boolean
        Return IsInKeyTable(New String(999) {}, key, f)
    End Function

    Private Function IsInKeyTable(ByVal arr() As String, ByVal key As String, ByVal f As String) As Boolean
        Dim IsVerified As Object = False
        Dim i As Integer = 0

        Try
            ' Runs until a match sets the flag; an unfilled or out-of-range entry throws, and the
            ' handler below returns False.
            While IsVerified = False
                If f.Equals(arr(i).Substring(0, 5)) Then
                    If (key.Equals(arr(i))) Then
                        IsVerified = True
                    End If
                End If
                i += 1
            End While

        Catch ex As Exception
            IsVerified = False
        End Try
        Return IsVerified

    End Function

#End Region

End Class
