' Stand-in for the maker's BDMCommon library: clsRevWord, the database reserved-word check used for
' table and view result names. The word list is the data file SqlReservedWords.txt (one word a line),
' embedded in the stubs assembly as "BDMCommon.SqlReservedWords.txt".
Namespace BDMCommon

    Public Class clsRevWord
        Private m_words As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        Public Sub New()
            Using s As IO.Stream = GetType(clsRevWord).Assembly.GetManifestResourceStream("BDMCommon.SqlReservedWords.txt"),
                  r As New IO.StreamReader(s)
                Dim line As String = r.ReadLine()
                While line IsNot Nothing
                    If line.Trim() <> "" Then m_words.Add(line.Trim())
                    line = r.ReadLine()
                End While
            End Using
        End Sub

        ''' <summary>True when word is an SQL reserved word (case does not matter).</summary>
        Public Function IsRevWord(ByVal word As String) As Boolean
            Return word IsNot Nothing AndAlso m_words.Contains(word.Trim())
        End Function
    End Class

End Namespace
