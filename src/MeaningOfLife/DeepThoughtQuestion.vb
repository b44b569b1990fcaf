' Holds a question, trimmed when set, and judges whether it asks the big question. ValidQuestion
' is true when the text has all four words answer, life, universe and everything, or the phrase
' meaning of life, in any case. ToString returns the trimmed text.
Imports System
Imports Microsoft.VisualBasic
Imports System.Math


Namespace MeaningOfLife
Public Class DeepThoughtQuestion
    Private _strQ As String

    Public Sub New(ByVal strQuestion As String)
        Me.Question = strQuestion
    End Sub

    Public ReadOnly Property ValidQuestion() As Boolean
        Get
            Dim blnAllWords As Boolean
            If InStr(_strQ, "answer", CompareMethod.Text) = 0 OrElse
               InStr(_strQ, "life", CompareMethod.Text) = 0 OrElse
               InStr(_strQ, "universe", CompareMethod.Text) = 0 OrElse
               InStr(_strQ, "everything", CompareMethod.Text) = 0 Then
                blnAllWords = False
            Else
                blnAllWords = True
            End If

            ' Or joins a Boolean with InStr's Integer position. True counts as -1, so the result
            ' is nonzero, and thus true, when either test passes.
            If blnAllWords Or InStr(_strQ, "meaning of life", CompareMethod.Text) Then
                Return True
            End If
            Return False
        End Get
    End Property

    Private Property Question() As String
        Get
            Return _strQ
        End Get
        Set(ByVal Value As String)
            _strQ = Trim(Value)
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Question
    End Function
End Class
End Namespace
