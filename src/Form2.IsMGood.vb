' Checks a key against a fixed table of license strings, accepting it only when f matches an
' entry's first five characters and key equals that whole entry.
Imports System.Security.Cryptography

Partial Public Class Form2
    Inherits System.Windows.Forms.Form

#Region "*****************    Keygen verify     *****************"

    Private Function IsMGood(ByVal key As String, ByVal f As String) As Boolean
        Dim IsVerified As Object = False
        Dim i As Integer
        Dim arr As String()
        Dim licKeys(999) As String
        licKeys(0) = "LICENSE_KEY_PLACEHOLDER"
        arr = licKeys

        i = 0

        Try
            ' Ends only on a match or an exception, such as Substring on an unset slot, which the
            ' catch turns into False.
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
