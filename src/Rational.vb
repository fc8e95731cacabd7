''' <summary>Структура для поддержки дробных чисел.</summary>
Structure Rational

	''' <summary>
	''' The sign lives in m_p only. For values built by the constructor, m_q is positive and shares
	''' no factor with m_p.
	''' </summary>
	Private m_p As Integer
	Private m_q As UInt32

	''' <summary>Создает новое дробное число.</summary>
	''' <param name="divisor">Знаменатель дроби. На ноль делить нельзя,
	''' потому иначе сгенерируется исключение ArgumetnException.</param>
	Public Sub New(ByVal dividend As Integer, Optional ByVal divisor As UInt32 = 1)
		' Checked before any field is set.
		If divisor = 0 Then
			Throw New ArgumentException("Cannot divide by zero.", "divident")
		Else
			m_p = dividend
			m_q = divisor
			Reduce()
		End If
	End Sub


	''' <summary>Неявно конвертирует целые в Rational</summary>
	Public Shared Widening Operator CType(ByVal number As Integer) As Rational
		Return New Rational(number)
	End Operator


	''' <summary>Числитель Rational.</summary>
	Public ReadOnly Property Dividend() As Integer
		Get
			Return m_p
		End Get
	End Property


	''' <summary>Знаменатель Rational.</summary>
	Public ReadOnly Property Divisor() As UInt32
		Get
			Return m_q
		End Get
	End Property


	''' <summary>Строковое представление числа в виде дроби p/q.</summary>
	Public Overrides Function ToString() As String
		If Divisor = 1 Then
			Return m_p.ToString()
		Else
			Return m_p.ToString() + "/" + m_q.ToString()
		End If
	End Function


	''' <summary>Парсит число в строковом представлении p/q.</summary>
	Public Shared Function Parse(ByVal repr As String) As Rational
		Dim i As Integer
		i = repr.IndexOf("/"c)
		If i = -1 Then
			' Without a slash the text is a whole number. The denominator is parsed unsigned, so a
			' sign goes before the numerator, as in "-3/4".
			Return Integer.Parse(repr)
		Else
			Return New Rational(Integer.Parse(repr.Substring(0, i)), UInt32.Parse(repr.Substring(i + 1)))
		End If
	End Function


	''' <summary>Наибольший общий делитель по алгоритму Евклида.</summary>
	Private Overloads Shared Function GCD(ByVal a As UInt32, ByVal b As UInt32) As UInt32
		Dim t As UInt32
		' GCD(18, 12) steps through 12, 6, then 0, giving 6.
		While b <> 0
			t = b
			b = a Mod b
			a = t
		End While
		Return a
	End Function


	''' <summary>"Сокращает" дробь.</summary>
	Private Sub Reduce()
		Dim g As UInt32
		' A zero numerator gives GCD(0, q) = q, so every zero becomes 0/1; 4/6 becomes 2/3.
		g = GCD(Math.Abs(m_p), m_q)
		m_p \= g
		m_q \= g
	End Sub

	''' <summary>Унарный плюс. Нуачего не делает. Зачем-то мне показалось нужным
	''' определить этот оператор</summary>
	Public Shared Operator +(ByVal r As Rational) As Rational
		Return r
	End Operator


	''' <summary>Унарный минус.</summary>
	Public Shared Operator -(ByVal r As Rational) As Rational
		' r is a copy, so the caller's value is unchanged.
		r.m_p = -r.m_p
		Return r
	End Operator


	''' <summary>Сложение двух дробных чисел</summary>
	Public Shared Operator +(ByVal r1 As Rational, ByVal r2 As Rational) _
		   As Rational

		' a/b + c/d = (ad + cb)/bd, reduced by the constructor: 1/2 + 1/3 = 5/6.
		Return New Rational(r1.m_p * r2.m_q + r2.m_p * r1.m_q, r1.m_q * r2.m_q)
	End Operator


	''' <summary>Вычитание двух дробных чисел</summary>
	Public Shared Operator -(ByVal r1 As Rational, ByVal r2 As Rational) _
		   As Rational

		Return r1 + (-r2)
	End Operator


	''' <summary>Умножение двух дробных чисел</summary>
	Public Shared Operator *(ByVal r1 As Rational, ByVal r2 As Rational) _
		   As Rational

		Return New Rational(r1.m_p * r2.m_p, r1.m_q * r2.m_q)
	End Operator


	''' <summary>Деление двух дробных чисел.</summary>
	''' <exception cref="System.ArgumentException">Возникает, если r2 = 0
	''' </exception>
	Public Shared Operator /(ByVal r1 As Rational, ByVal r2 As Rational) _
		   As Rational

		' The sign of r2 moves to the numerator, so the denominator stays positive:
		' 1/2 / -1/3 = -3/2.
		Return New Rational(Math.Sign(r2.m_p) * r1.m_p * r2.m_q, r1.m_q * Math.Abs(r2.m_p))
	End Operator


	''' <summary>Сравнение двух дробных чисел на равенство</summary>
	Public Shared Operator =(ByVal r1 As Rational, ByVal r2 As Rational) _
		   As Boolean

		' Comparing fields is enough because both values are reduced: 2/4 is stored as 1/2.
		If r1.m_p <> r2.m_p OrElse r1.m_q <> r2.m_q Then
			Return False
		Else
			Return True
		End If
	End Operator


	''' <summary>Сравнение двух дробных чисел на неравенство</summary>
	Public Shared Operator <>(ByVal r1 As Rational, ByVal r2 As Rational) _
		   As Boolean

		Return Not r1 = r2
	End Operator


	''' <summary>Сравнение меньше</summary>
	Public Shared Operator <(ByVal r1 As Rational, ByVal r2 As Rational) _
		   As Boolean

		' Both denominators are positive, so cross products decide; Integer times UInt32 is a Long
		' and does not overflow.
		Return (r1.m_p * r2.m_q < r2.m_p * r1.m_q)
	End Operator


	''' <summary>Сравнение меньше или равно</summary>
	Public Shared Operator <=(ByVal r1 As Rational, ByVal r2 As Rational) _
		   As Boolean

		Return (r1 < r2) OrElse (r1 = r2)
	End Operator


	''' <summary>Сравнение больше</summary>
	Public Shared Operator >(ByVal r1 As Rational, ByVal r2 As Rational) _
		   As Boolean

		Return Not r1 <= r2
	End Operator


	''' <summary>Сравнение больше или равно</summary>
	Public Shared Operator >=(ByVal r1 As Rational, ByVal r2 As Rational) _
		   As Boolean

		Return Not r1 < r2

	End Operator


End Structure
