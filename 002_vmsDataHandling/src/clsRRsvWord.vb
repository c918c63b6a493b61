' Loads a newline-separated list of R reserved words from the embedded resource once per instance
' and answers exact, case-sensitive membership queries against it.
Option Explicit On

Imports System.Linq


Public Class clsRRsvWord
    Private rsvWord() As String

    Public Sub New()
        Try
            Dim rRsvWordList As String
            rRsvWordList = My.Resources.RRsvWord
            rsvWord = Split(rRsvWordList, vbNewLine)
        Catch ex As Exception

        End Try
    End Sub

    Public Function IsRRsvWord(ByVal word As String) As Boolean
        Return rsvWord.Contains(word)
    End Function
End Class
