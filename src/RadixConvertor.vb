Imports System
Imports System.Text
Imports Microsoft.VisualBasic
Public Class RadixConvertor

#Region "Var Declarations"

    Public Const RADIXCONVERTOR_DECIMAL As Integer = 10
    Public Const RADIXCONVERTOR_BINARY As Integer = 2
    Public Const RADIXCONVERTOR_OCTAL As Integer = 8
    Public Const RADIXCONVERTOR_HEXADECIMAL As Integer = 16

#End Region
#Region "Support Classes"

    Public Class RadixConvertorConversionException
        Inherits ApplicationException
        Public Sub New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

#End Region
#Region "Private Variables"

    Dim _Magnitude As Long
    ''' <summary>
    ''' The index is the digit value. The 36 symbols cover every radix up to 36.
    ''' </summary>
    Dim _Lookup() As Char = { _
     "0", "1", "2", "3", _
     "4", "5", "6", "7", _
     "8", "9", "A", "B", _
     "C", "D", "E", "F", _
     "G", "H", "I", "J", _
     "K", "L", "M", "N", _
     "O", "P", "Q", "R", _
     "S", "T", "U", "V", _
     "W", "X", "Y", "Z"}

#End Region
#Region "Methods"

    Public Sub SetInput(ByVal value As String, _
     ByVal radixFrom As Integer)
        If radixFrom < 2 _
         Or radixFrom > 36 Then
            Throw New RadixConvertorConversionException _
             ("Argument ""radixFrom"" is incorrect, must be " & _
              "in the range 2 to 36 inclusive.")
        End If
        Dim total As Long = 0
        Dim place As Long = 1
        ' Surrounding whitespace is trimmed, then leading zeros and spaces. An all-zero input
        ' becomes empty and gives Magnitude 0.
        Dim trimmed As String = value.Trim().TrimStart( _
         New Char() {"0"c, " "c}).ToUpper
        Dim digitVal As Integer = 0
        Try
            ' Digits are read right to left, and place grows by radixFrom after each digit but the
            ' leftmost, so it does not overflow past the last place. In base 16, "1F" gives
            ' 15 * 1 + 1 * 16 = 31.
            For x As Integer = trimmed.Length - 1 To 0 Step -1
                digitVal = GetNumberFromChar(trimmed.Chars(x))
                If digitVal >= radixFrom Then
                    Throw New RadixConvertorConversionException _
                     ("Argument ""value"" contains characters " & _
                      "that are illegal for the specified " & _
                      "value of radixFrom.  Characters in " & _
                      "argument value must represent numbers " & _
                      "that range from 0 to (radixFrom - 1).")
                End If
                total += digitVal * place
                If x > 0 Then place *= radixFrom
            Next
            Magnitude = total
        Catch ex As OverflowException
            Throw New RadixConvertor.RadixConvertorConversionException _
             ("SetInput(): Overflow error during conversion." & vbCrLf & _
              "Permitted Magnitude range: 0 to " & Long.MaxValue.ToString _
              & " (when written in decimal)")
        End Try
    End Sub

    Private Function GetNumberFromChar(ByVal digit As Char) As Integer
        Dim retVal As Integer = _Lookup.Length
        digit = Char.ToUpper(digit)
        ' A character that is neither a digit nor a letter keeps a value that no radix allows, so
        ' SetInput rejects it as illegal.
        If Char.IsDigit(digit) Then
            retVal = Int32.Parse(digit)
        ElseIf Char.IsLetter(digit) Then
            ' pull number from letter in alphabet
            ' A is 65, B is 66, etc., so A maps to 10
            retVal = Asc(digit) - 55
        End If
        Return retVal
    End Function

    Public Function Convert(ByVal radixTo As Integer) As String
        If radixTo < 2 _
         Or radixTo > 36 Then
            Throw New RadixConvertorConversionException _
             ("Convert(): Argument radixTo is incorrect, must be in " & _
              "the range 2 to 36 inclusive.")
        End If
        If _Magnitude < 0 Then
            Throw New RadixConvertorConversionException _
             ("Convert(): Magnitude is negative, must be in the range 0 to " & _
              Long.MaxValue.ToString & ".")
        End If
        If _Magnitude = 0 Then
            Return "0"
        End If
        Dim output As New System.Text.StringBuilder("")
        Dim big, digitVal, shrinker As Long
        shrinker = _Magnitude
        ' The starting power, the highest power of radixTo not above n, is built from 1 in Long:
        ' Math.Pow rounds powers above 2^53 and can round past Long.MaxValue. The test compares
        ' against shrinker \ radixTo, so big * radixTo is never computed past shrinker and cannot
        ' overflow.
        big = 1
        Do While big <= shrinker \ radixTo
            big *= radixTo
        Loop
        ' Each step emits the digit at the current power and removes it. For example, 31 in base
        ' 16: 31 \ 16 = 1, remainder 15 gives "F", so the result is "1F".
        Do
            digitVal = (shrinker \ big)
            output.Append(_Lookup(digitVal))
            shrinker -= (digitVal * big)
            big \= radixTo
        Loop While big <> 0
        Return output.ToString.ToUpper
    End Function

    Public Function Convert(ByVal value As String, _
     ByVal radixFrom As Integer, ByVal radixTo As Integer) As String
        SetInput(value, radixFrom)
        Return Convert(radixTo)
    End Function

    Public Function Convert(ByVal magnitude As Long, _
     ByVal radixTo As Integer) As String
        _Magnitude = magnitude
        Return Convert(radixTo)
    End Function

#End Region
#Region "Properties"

    Public Property Magnitude() As Long
        Get
            Return _Magnitude
        End Get
        Set(ByVal Value As Long)
            _Magnitude = Value
        End Set
    End Property

#End Region
End Class
