' Checks whether a string holds any character other than "0", scanning it one character at a time.
Option Strict On
Option Explicit On

Partial Public Class PntAddTraverse
    Inherits System.Windows.Forms.Form

    Private Function NotAllZero(ByVal ChkStr As String) As Boolean
        Dim RetFlag As Boolean = False
        Dim I As Short

        ' Mid is one-based. An empty string skips the loop and returns False, "000" returns False,
        ' and "0A0" returns True at its second character.
        For I = 1 To CShort(Len(ChkStr))
            If Mid(ChkStr, I, 1) <> "0" Then
                RetFlag = True
                Exit For
            End If
        Next

        Return RetFlag
    End Function

    Private Sub ProcClosure_Click(sender As System.Object, e As System.EventArgs)
    End Sub
End Class
