''' <summary>
''' 文本数字，用于高进制数转化
''' </summary>
Public Class TextNumber

    ''' <summary>
    ''' Each character's zero-based position is its digit value, so the base can be at most the
    ''' string's length, and "a" (10) and "A" count as different digits.
    ''' </summary>
    Private SystemString As String = "0123456789abcdefghijklmnopqrstuvwxyz{}[]()<>/\~!@#$%^&*=|?,.:;ABCDEFGHIJKLMN_PQRSTUVWXYZ"
    Private SystemArray() As Char = SystemString.ToArray()
    Private mNumberSystem As Int64 = 36
    ''' <summary>
    ''' Minimum width of ToString output; 0 means no padding.
    ''' </summary>
    Private mStringLength As Integer = 0

    Public Sub New()
    End Sub

    Public Sub New(numberSystem As Int64)
        Me.New(numberSystem, 0)
    End Sub

    ''' <summary>
    ''' 根据指定的进制来初始化
    ''' </summary>
    ''' <param name="numberSystem">进制数，最高88进制，最低2进制，默认36进制</param>
    Public Sub New(ByVal numberSystem As Int64, ByVal stringLength As Integer)
		Try
			If numberSystem < 2 Then Throw New Exception("最低2进制")
			If numberSystem > SystemString.Length Then Throw New Exception("最高" & SystemString.Length & "进制")
			mNumberSystem = numberSystem
			mStringLength = stringLength
		Catch ex As Exception
			Throw
		End Try

    End Sub

    ''' <summary>
    ''' 将数字字符串转化为数字
    ''' </summary>
    ''' <param name="s">数字字符串</param>
	Public Function ToNumber(ByVal s As String) As Int64
		Dim functionReturnValue As Int64 = 0
		Dim index As Integer, tempC As Int64
		Dim power As Int64 = 1
		Dim xc As String

		Try
			' Reversing puts the least significant digit first, so power can start at 1 and grow.
			s = StrReverse(s)
			For index = 1 To s.Length
				xc = Mid(s, index, 1)
				' InStr is 1-based, so subtracting 1 gives the digit value.
				tempC = InStr(1, SystemString, xc, CompareMethod.Binary) - 1
				' Int64 arithmetic keeps every digit; power is mNumberSystem ^ (index - 1).
				functionReturnValue = functionReturnValue + tempC * power
				' Power grows only between digits. In base 36, "2s" reverses to "s2", giving 28*1
				' + 2*36 = 100.
				If index < s.Length Then power = power * mNumberSystem
			Next
            Return functionReturnValue
		Catch ex As Exception
			Throw
		End Try

	End Function


    ''' <summary>
    ''' 将数字转化为指定进制的字符串
    ''' </summary>
    ''' <param name="n">正数数字</param>
    Public Function ToString(ByVal n As Int64) As String

        Dim tempI As Integer
        Dim tempS As System.Text.StringBuilder

        Try

            ' The sign is dropped, so -100 and 100 produce the same text.
            n = System.Math.Abs(n)
            tempS = New System.Text.StringBuilder
            ' Do...Loop Until runs at least once, so 0 yields "0" rather than an empty string.
            Do
                tempI = n Mod mNumberSystem
                tempS.Append(SystemArray(tempI).ToString)
                n = n \ mNumberSystem
            Loop Until n = 0

            ' Digits are collected least significant first, then reversed. In base 36, 100 mod 36
            ' = 28 gives "s" and 100 \ 36 = 2 gives "2", so the result is "2s".
            ToString = StrReverse(tempS.ToString)
            If ToString.Length >= mStringLength Then
                Return ToString
            Else
                ' Shorter results are left-padded with "0" and longer ones are never cut, so width
                ' 4 turns "2s" into "002s".
                Return Right(StrDup(mStringLength, "0") & ToString, mStringLength)
            End If

        Catch ex As Exception
            Throw
        End Try

    End Function

End Class
