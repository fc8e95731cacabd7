''' <summary>
''' Transportation table with stores as rows and shops as columns. Capacities are edited while no
''' basis exists; NorthWestCorner or MinimalElement builds one, after which ProposeBaseChange and
''' ChangeBase swap cells.
''' </summary>
Class TPMatrix

#Region "Fields"
	''' <summary>Ячейки матрицы.</summary>
	Private m_cells(,) As Cell
	''' <summary>Ёмкости складов.</summary>
	Private m_store_caps() As Rational
	''' <summary>Ёмкости магазинов.</summary>
	Private m_shop_caps() As Rational

	''' <summary>Потенциалы складов. Hasvalue=False - значение еще не найдено, ...</summary>
	Private m_store_potentials() As Nullable(Of Rational)
	''' <summary>Потенциалы магазинов. Hasvalue=False - значение еще не найдено, ..</summary>
	Private m_shop_potentials() As Nullable(Of Rational)

	''' <summary>Ссылки на базисные ячейки</summary>
	Private m_base() As Coord

	''' <summary>Цикл для перестановки базиса.</summary>
	Private m_cycle As New List(Of Coord)
	''' <summary>Старый проигравший базис при перестановке.</summary>
	Private m_loser As Coord
	''' <summary>Закончена ли стадия построения базиса?</summary>
	Private m_base_done As Boolean = False
	''' <summary>Номер текущей итерации при решении.</summary>
	Private m_iteration As Integer = 0

#End Region

#Region "Methods and fields"
	''' <summary>Конструктор класса.</summary>
	Public Sub New(ByVal stores As Integer, ByVal shops As Integer)
		If stores <= 0 OrElse shops <= 0 Then
			Throw New ArgumentException
		End If

		ReDim m_store_caps(stores - 1)
		ReDim m_store_potentials(stores - 1)
		ReDim m_shop_caps(shops - 1)
		ReDim m_shop_potentials(shops - 1)
		ReDim m_cells(stores - 1, shops - 1)

		' The basis holds stores+shops-1 cells, e.g. 3 stores and 4 shops give 6.
		ReDim m_base(stores + shops - 2)

		' A default Rational has denominator 0 because structure fields start at zero, so every
		' capacity and price is set to 0 explicitly, which stores it as 0/1.
		For i As Integer = 0 To stores - 1
			m_store_caps(i) = 0
		Next
		For i As Integer = 0 To shops - 1
			m_shop_caps(i) = 0
		Next
		For i As Integer = 0 To stores - 1
			For j As Integer = 0 To shops - 1
				m_cells(i, j).price = 0
			Next
		Next

	End Sub

	''' <summary>Ёмкость склада.</summary>
	''' <exception cref="System.ArgumentException">Ёмкость отрицательна
	''' </exception>
	''' <exception cref="System.IndexOutOfRangeException">storeno вышел за пределы
	''' матрицы.</exception>
	''' <remarks>После изменения обновляются stores и shops, то есть базисные
	''' значения в матрице.
	''' Вызывает событие Changed с номером склада.</remarks>
	Default Public Property StoreCaps(ByVal storeno As Integer) As Rational
		Get
			If storeno < 0 Then
				Throw New ArgumentException()
			End If
			Return m_store_caps(storeno)
		End Get
		Set(ByVal value As Rational)
			Dim dcaps As Rational
			If storeno < 0 OrElse value < 0 Then
				Throw New ArgumentException
			End If
			' Capacities are frozen once a basis exists; ResetBase reopens editing.
			If m_base_done Then
				Throw New InvalidOperationException()
			End If

			' These setters keep total supply equal to total demand. A rise is added to shop 0. A
			' drop goes to the next store cyclically: lowering store 2 of 3 from 10 to 6 adds 4 to
			' store 0.
			dcaps = m_store_caps(storeno) - value

			If dcaps <= 0 Then
				m_shop_caps(0) += value - m_store_caps(storeno)
				RaiseEvent Changed(Me, New WhereEventArgs(-1, 0))
			ElseIf m_store_caps.Length > 1 Then
				m_store_caps((storeno + 1) Mod m_store_caps.Length) += _
				   m_store_caps(storeno) - value
				RaiseEvent Changed(Me, New WhereEventArgs((storeno + 1) _
				   Mod m_store_caps.Length, -1))
			Else
				' With a single store, the drop is taken from the shops in order, zeroing each
				' until it is covered. Shops 3 and 5 with a drop of 4 become 0 and 4. The totals
				' are equal, so the shops hold enough and i stays in range.
				Dim i As Integer = 0
				Do
					RaiseEvent Changed(Me, New WhereEventArgs(-1, i))
					If m_shop_caps(i) < dcaps Then
						dcaps -= m_shop_caps(i)
						m_shop_caps(i) = 0
						i += 1
					Else
						m_shop_caps(i) -= dcaps
						dcaps = 0
						Exit Do
					End If
				Loop
			End If
			m_store_caps(storeno) = value
			RaiseEvent Changed(Me, New WhereEventArgs(storeno, -1))
		End Set
	End Property

	''' <summary>Ёмкость магазина.</summary>
	''' <exception cref="System.ArgumentException">Ёмкость отрицательна
	''' </exception>
	''' <exception cref="System.IndexOutOfRangeException">shopno вышел за пределы
	''' матрицы.</exception>
	''' <remarks>После изменения обновляются stores и shops, то есть базисные
	''' значения в матрице.
	''' Вызывает событие Changed с номером магазина.</remarks>
	Public Property ShopCaps(ByVal shopno As Integer) As Rational
		Get
			Return m_shop_caps(shopno)
		End Get
		Set(ByVal value As Rational)
			Dim dcaps As Rational
			If value < 0 Then
				Throw New ArgumentException
			End If
			If m_base_done Then
				Throw New InvalidOperationException()
			End If

			' Mirrors StoreCaps with stores and shops swapped.
			dcaps = m_shop_caps(shopno) - value

			If dcaps <= 0 Then
				m_store_caps(0) += value - m_shop_caps(shopno)
				RaiseEvent Changed(Me, New WhereEventArgs(0, -1))
			ElseIf m_shop_caps.Length > 1 Then
				m_shop_caps((shopno + 1) Mod m_shop_caps.Length) += _
				   m_shop_caps(shopno) - value
				RaiseEvent Changed(Me, New WhereEventArgs(-1, (shopno + 1) _
				   Mod m_shop_caps.Length))
			Else
				Dim i As Integer = 0
				Do
					RaiseEvent Changed(Me, New WhereEventArgs(i, -1))
					If m_store_caps(i) < dcaps Then
						dcaps -= m_store_caps(i)
						m_store_caps(i) = 0
						i += 1
					Else
						m_store_caps(i) -= dcaps
						dcaps = 0
						Exit Do
					End If
				Loop
			End If
			m_shop_caps(shopno) = value
			RaiseEvent Changed(Me, New WhereEventArgs(-1, shopno))
		End Set
	End Property

	''' <summary>Цена перевозки единичной единицы позиции со склада на магазин.
	''' </summary>
	''' <exception cref="System.ArgumentException">Цена отрицательна
	''' </exception>
	''' <exception cref="System.IndexOutOfRangeException">Номера за пределами
	''' матрицы.</exception>
	''' <remarks>В случае изменения ячейки, которая попадает в базис, заново
	''' рассчитываются потенциалы, вызывается событие
	''' Changed с аргументом (-1, -1).
	''' Иначе просто вызывается событие Changed с аргументом (Store, Shop).
	''' </remarks>
	Public Property Prices(ByVal store As Integer, ByVal shop As Integer) As _
	   Rational
		Get
			Return m_cells(store, shop).price
		End Get
		Set(ByVal value As Rational)
			If value < 0 Then
				Throw New ArgumentException
			End If
			m_cells(store, shop).price = value
			' A basis cell's price feeds the potentials, so they are recomputed and the whole
			' matrix is reported changed.
			If m_base_done And m_cells(store, shop).is_base Then
				CalculatePotentials()
				RaiseEvent Changed(Me, New WhereEventArgs(-1, -1))
			Else
				RaiseEvent Changed(Me, New WhereEventArgs(store, shop))
			End If
		End Set
	End Property

	''' <summary>Количество складов у матрицы. Только для чтения.</summary>
	Public ReadOnly Property StoresCount() As Integer
		Get
			Return m_store_caps.Length
		End Get
	End Property


	''' <summary>Количество магазинов у матрицы. Только для чтения.</summary>
	Public ReadOnly Property ShopsCount() As Integer
		Get
			Return m_shop_caps.Length
		End Get
	End Property


	''' <summary>Сумма потенциалов ячейки. Только для чтения.</summary>
	''' <exception cref="System.InvalidOperationException">Вызывается в стадии
	''' построения базиса.</exception>
	''' <exception cref="System.IndexOutOfRangeException">Номера за пределами
	''' матрицы.</exception>
	Public ReadOnly Property PotentialSum(ByVal store As Integer, ByVal shop _
	   As Integer) As Rational
		Get
			If Not m_base_done Then
				Throw New InvalidOperationException()
			End If
			' For basis cells this sum equals the price by construction. For other cells it can be
			' set against the price, as in the method of potentials.
			Return m_store_potentials(store).Value + m_shop_potentials(shop).Value
		End Get
	End Property


	''' <summary>Устанавливает базисные значения в матрицу методом минимального
	''' элемента. Рассчитывает начальные потенциалы.</summary>
	Public Sub MinimalElement()
		Dim cloned_store_caps() As Rational, cloned_shop_caps() As Rational
		Dim good_stores As BitArray, good_shops As BitArray
		Dim i As Integer = 0
		Dim shop, store As Integer
		Dim min_cell As Coord
		Dim min_price As Rational

		m_base_done = False

		' Flags from a previous basis are erased. Quantities of non-basis cells are left, but
		' Quantity returns only basis cells.
		ClearBase()
		' Work on copies so the stored capacities survive the allocation.
		cloned_store_caps = CType(m_store_caps.Clone(), Rational())
		cloned_shop_caps = CType(m_shop_caps.Clone(), Rational())
		good_stores = New BitArray(cloned_store_caps.Length, True)
		good_shops = New BitArray(cloned_shop_caps.Length, True)

		' Exactly stores+shops-1 cells are chosen. Each pass takes the cheapest cell whose store
		' and shop are both open; the strict < keeps the first such cell in row-major order on
		' ties.
		While i < cloned_store_caps.Length + cloned_shop_caps.Length - 1
			min_price = Integer.MaxValue
			For store = 0 To cloned_store_caps.GetUpperBound(0)
				If good_stores(store) Then
					For shop = 0 To cloned_shop_caps.GetUpperBound(0)
						If good_shops(shop) AndAlso _
						   m_cells(store, shop).price < min_price Then
							min_cell = New Coord(store, shop)
							min_price = m_cells(store, shop).price
						End If
					Next shop
				End If
			Next store
			m_base(i) = min_cell
			m_cells(min_cell.row, min_cell.column).is_base = True
			i += 1

			' The cell takes the smaller of remaining supply and demand and closes that store or
			' shop. On a tie only the store closes, so the shop stays open with 0 left and can
			' still get zero-quantity basis cells. This keeps the count at stores+shops-1. The
			' last open store is never closed, so its row stays available to the end.
			If cloned_store_caps(min_cell.row) <= cloned_shop_caps(min_cell.column) _
				AndAlso NumBitsSet(good_stores) > 1 Then
				good_stores.Set(min_cell.row, False)
				m_cells(min_cell.row, min_cell.column).quantity _
				   = cloned_store_caps(min_cell.row)
				cloned_shop_caps(min_cell.column) -= cloned_store_caps(min_cell.row)
			Else
				good_shops.Set(min_cell.column, False)
				m_cells(min_cell.row, min_cell.column).quantity = _
				   cloned_shop_caps(min_cell.column)
				cloned_store_caps(min_cell.row) -= cloned_shop_caps(min_cell.column)
			End If
		End While
		m_base_done = True
		m_iteration = 0
		CalculatePotentials()
		RaiseEvent Changed(Me, New WhereEventArgs(-1, -1))
	End Sub

	''' <summary>Устанавливает базисные значения в матрицу методом северо-западного
	''' угла. Рассчитывает начальные потенциалы.</summary>
	Public Sub NorthWestCorner()
		Dim cloned_store_caps() As Rational, cloned_shop_caps() As Rational
		Dim store As Integer = 0, shop As Integer = 0

		m_base_done = False
		ClearBase()
		cloned_store_caps = CType(m_store_caps.Clone(), Rational())
		cloned_shop_caps = CType(m_shop_caps.Clone(), Rational())

		' From the top-left cell the walk goes down when the store closes and right when the shop
		' closes, with MinimalElement's tie rule, and ends at the bottom-right cell.
		For i As Integer = 0 To m_base.Length - 1
			m_base(i) = New Coord(store, shop)
			m_cells(store, shop).is_base = True
			If cloned_store_caps(store) <= cloned_shop_caps(shop) _
				AndAlso store < cloned_store_caps.Length - 1 Then
				m_cells(store, shop).quantity = cloned_store_caps(store)
				cloned_shop_caps(shop) -= cloned_store_caps(store)
				store += 1
			Else
				m_cells(store, shop).quantity = cloned_shop_caps(shop)
				cloned_store_caps(store) -= cloned_shop_caps(shop)
				shop += 1
			End If
		Next
		m_base_done = True
		m_iteration = 0
		CalculatePotentials()
		RaiseEvent Changed(Me, New WhereEventArgs(-1, -1))
	End Sub

	''' <summary>Сбрасывает базис в нулевое состояние.</summary>
	''' <remarks>Вызывает Changed(-1, -1).</remarks>
	Public Sub ResetBase()
		' Only the flag is cleared; basis flags and quantities stay until the next MinimalElement.
		m_base_done = False
		RaiseEvent Changed(Me, New WhereEventArgs(-1, -1))
	End Sub

	''' <summary>Показывает, закончена ли стадия построения базиса. Только для 
	''' чтения.</summary>
	Public ReadOnly Property IsBaseDone() As Boolean
		Get
			Return m_base_done
		End Get
	End Property

	''' <summary>Возвращает текущую общую стоймость перевозки - сумму
	''' произведений параметров базисных ячеек</summary>
	Public Function GetCost() As Rational
		Dim s As Rational = 0, c As Coord
		If Not m_base_done Then
			Throw New ArgumentException
		End If
		For Each c In m_base
			' Cells with price 2 and quantity 10 and price 3 and quantity 5 cost 35.
			s += m_cells(c.row, c.column).price * m_cells(c.row, c.column).quantity
		Next
		Return s
	End Function

	''' <summary>Проверяет, входит ли ячейка в базис.</summary>
	''' <exception cref="System.IndexOutOfRangeException">Номера вышли за пределы
	''' матрицы.</exception>
	Public ReadOnly Property IsBase(ByVal store As Integer, ByVal shop As _
	   Integer) As Boolean
		Get
			If Not m_base_done Then
				Throw New InvalidOperationException()
			End If
			Return m_cells(store, shop).is_base
		End Get
	End Property

	''' <summary>Возвращает количество элементов, перевазимых за един тип из
	''' склада в магазин. Только для базисных ячеек.</summary>
	''' <exception cref="System.ArgumentException">Ячека не входит в базис.
	''' </exception>
	''' <exception cref="System.IndexOutOfRangeException">Номера за пределами
	''' матрицы.</exception>
	Public ReadOnly Property Quantity(ByVal store As Integer, ByVal shop As _
	   Integer) As Rational
		Get
			If Not m_cells(store, shop).is_base Then
				Throw New ArgumentException
			Else
				Return m_cells(store, shop).quantity
			End If
		End Get
	End Property

	''' <summary>Предлагает заменить базис - то есть включить в базис ячейку
	''' [Store, Shop] и исключить другую. Возвращает цикл для перерассчета базиса.
	''' Также предлагает ячейку, которая может быть убрана из базиса.</summary>
	''' <exception cref="System.ArgumentException">Ячейка уже входит в базис.
	''' </exception>
	''' <exception cref="System.IndexOutOfRangeException">Номера выходят за пределы
	''' матрицы.</exception>
	Public Function ProposeBaseChange(ByVal store As Integer, ByVal shop As _
	   Integer, ByRef candidateForRemoval As Coord) As _
	   ObjectModel.ReadOnlyCollection(Of Coord)
		Dim i, j As Integer, q1, q2 As Rational

		If m_cells(store, shop).is_base Then
			Throw New ArgumentException
		End If

		' The entering cell is flagged as basis during the search so the path can close back on
		' it. Visited flags are reset for a fresh search.
		m_cells(store, shop).is_base = True
		For i = 0 To m_store_caps.Length - 1
			For j = 0 To m_shop_caps.Length - 1
				m_cells(i, j).visited = False
			Next
		Next

		m_cycle.Clear()
		' m_cycle(0) is always the entering cell; ChangeBase relies on this.
		m_cycle.Add(New Coord(store, shop))
		m_cells(store, shop).visited = True

		DFSHelper(store, shop)
		' The flag is restored here; only ChangeBase makes the cell basis for real.
		m_cells(store, shop).is_base = False

		i = 1
		' The search may step several times along one row or column. The middle cell of any three
		' in a line is dropped, leaving only corners: (0,0),(0,2),(0,3) loses (0,2).
		While i < m_cycle.Count - 1
			If m_cycle(i - 1).column = _
				   m_cycle(i).column AndAlso m_cycle(i).column = _
			   m_cycle(i + 1).column OrElse m_cycle(i - 1).row = m_cycle(i).row AndAlso _
			   m_cycle(i).row = m_cycle(i + 1).row Then

				m_cycle.RemoveAt(i)
			Else
				i += 1
			End If
		End While
		' Corners alternate row and column steps, so they come in pairs. The pass above never
		' compares across the wrap from last to first; dropping the last cell on an odd count
		' keeps signs alternating +,-,+,-.
		If m_cycle.Count Mod 2 = 1 Then
			m_cycle.RemoveAt(m_cycle.Count - 1)
		End If

		' Odd positions lose quantity. The leaving cell is the one with the least quantity among
		' them, with ties going to the smaller Coord.
		j = 1
		For i = 3 To m_cycle.Count - 1 Step 2
			q1 = m_cells(m_cycle(i).row, m_cycle(i).column).quantity
			q2 = m_cells(m_cycle(j).row, m_cycle(j).column).quantity
			If q1 < q2 OrElse q1 = q2 AndAlso m_cycle(i).CompareTo(m_cycle(j)) < 0 Then
				j = i
			End If
		Next

		candidateForRemoval = m_cycle(j)
		' Kept for ChangeBase, which uses the cycle and loser of the latest proposal.
		m_loser = candidateForRemoval
		Return m_cycle.AsReadOnly()
	End Function

	''' <summary>Производит перестановку базиса с предложенными в ProposeBase-
	''' Qhange значх=ениями.</summary>
	''' <exception cref="System.InvalidOperationException">Перед перестановкой
	''' нужно вызвать ProposeBaseChange(). Также не работает в первой фазе базиса.
	''' </exception>
	Public Sub ChangeBase()
		Dim c As Coord, gains As Boolean
		Dim moved As Rational
		If Not m_base_done Then
			Throw New InvalidOperationException()
		End If

		' The entering cell may hold a quantity from an earlier run, so it is zeroed before
		' receiving moved.
		m_cells(m_cycle(0).row, m_cycle(0).column).quantity = 0

		moved = m_cells(m_loser.row, m_loser.column).quantity
		gains = True
		' Even positions gain moved and odd ones lose it, so row and column totals stay the same and
		' the loser drops to 0. Quantities 0,7,3,4 with moved = 4 become 4,3,7,0.
		For Each c In m_cycle
			If gains Then
				m_cells(c.row, c.column).quantity += moved
			Else
				m_cells(c.row, c.column).quantity -= moved
			End If
			gains = Not gains
		Next
		m_cells(m_cycle(0).row, m_cycle(0).column).is_base = True
		m_cells(m_loser.row, m_loser.column).is_base = False

		' The entering cell takes the loser's slot, so m_base keeps its length.
		m_base(Array.IndexOf(m_base, m_loser)) = m_cycle(0)

		CalculatePotentials()
		m_iteration += 1
		RaiseEvent Changed(Me, New WhereEventArgs(-1, -1))
	End Sub


	''' <summary>Возвращает текущую матрицу в строковом представлении.</summary>
	''' <exception cref="System.ArgumentException">Базис еще не построен.
	''' </exception>
	Public Function Dump() As String
		Dim sb As New System.Text.StringBuilder
		Dim r, p As Rational
		Dim i, j As Integer
		Dim ba As Coord

		If Not m_base_done Then
			Throw New ArgumentException
		End If

		' The problem statement is written only at iteration 0, so successive dumps print it once.
		If m_iteration = 0 Then
			sb.AppendFormat("Задача: {0} складов, {1} магазинов." & vbCrLf, m_store_caps.Length, m_shop_caps.Length)
			sb.Append("Ёмкости складов: ")
			For Each r In m_store_caps
				sb.Append(r.ToString + " ")
			Next
			sb.AppendLine()
			sb.Append("Ёмкости магазинов: ")
			For Each p In m_shop_caps
				sb.Append(p.ToString + " ")
			Next
			sb.AppendLine()
			sb.AppendLine("Цены перевозок:")
			For i = 0 To m_store_caps.Length - 1
				For j = 0 To m_shop_caps.Length - 1
					sb.Append(m_cells(i, j).price.ToString + vbTab)
				Next
				sb.AppendLine()
			Next
			sb.AppendLine()

		End If


		sb.AppendFormat("Итерация №{0}." & vbCrLf, m_iteration)
		sb.AppendLine()
		sb.AppendLine("Текущая база:")
		For Each ba In m_base
			' Coordinates are printed 1-based.
			sb.AppendLine("(" & ba.row + 1 & "," & ba.column + 1 & ") -> " & _
			   m_cells(ba.row, ba.column).quantity.ToString())
		Next

		sb.AppendFormat("Текущая стоимость: {0}" & vbCrLf, GetCost())
		sb.AppendLine()

		Return sb.ToString()
	End Function

	''' <summary>Вызывается после значимых изменений ячеек, ёмкостей складов и
	''' магазинов, после установления базиса и его перестановки.</summary>
	Public Event Changed(ByVal sender As Object, ByVal e As WhereEventArgs)

#End Region

#Region "Private methods"

	''' <summary>Стирает базис из матрицы.</summary>
	Private Sub ClearBase()
		Dim i, j As Integer

		For i = 0 To m_cells.GetUpperBound(0)
			For j = 0 To m_cells.GetUpperBound(1)
				m_cells(i, j).is_base = False
			Next
		Next

	End Sub

	''' <summary>Рассчитывает начальные потенциалы.</summary>
	Private Sub CalculatePotentials()
		Dim i, j As Integer

		For i = 0 To m_store_potentials.Length - 1
			m_store_potentials(i) = Nothing
		Next
		For j = 0 To m_shop_potentials.Length - 1
			m_shop_potentials(j) = Nothing
		Next

		' Store 0 is fixed at potential 0, and the rest follow from u+v = price on each basis
		' cell. Price 5 at (0,2) gives shop 2 the value 5; then price 7 at (1,2) gives store 1 the
		' value 2. Stores or shops not linked to store 0 through basis cells keep no value.
		m_store_potentials(0) = New Rational(0)
		CalculatePotentialsHelperStore(0)
	End Sub

	''' <summary>Вспомогательная процедура для рекурсивного расчета базисных
	''' потенциалов. Расчет начинается с определенного склада.</summary>
	Private Sub CalculatePotentialsHelperStore(ByVal store As Integer)
		Dim shop As Integer

		For shop = 0 To m_shop_potentials.Length - 1
			If m_cells(store, shop).is_base AndAlso _
			   Not m_shop_potentials(shop).HasValue Then
				' A potential is set only while it has no value, so each is assigned once and the
				' recursion between stores and shops ends.
				m_shop_potentials(shop) = m_cells(store, shop).price - m_store_potentials(store).Value
				CalculatePotentialsHelperShop(shop)
			End If
		Next
	End Sub

	''' <summary>Вспомогательная процедура для рекурсивного расчета базисных
	''' потенциалов. Расчет начинается с определенного магазина.</summary>
	Private Sub CalculatePotentialsHelperShop(ByVal shop As Integer)
		Dim store As Integer

		For store = 0 To m_store_potentials.Length - 1
			If m_cells(store, shop).is_base AndAlso Not _
			   m_store_potentials(store).HasValue Then
				m_store_potentials(store) = _
				   m_cells(store, shop).price - m_shop_potentials(shop).Value
				CalculatePotentialsHelperStore(store)
			End If
		Next
	End Sub

	''' <summary>Вспомогательный метод для реализации поиска базиса заданной ячейки
	''' в режиме построения базиса.</summary>
	Private Function DFSHelper(ByVal row As Integer, ByVal column As Integer) As Boolean
		' Depth-first search for a closed path through basis cells back to m_cycle(0). It tries
		' column moves first, then row moves, and returns True once the start is reached again.
		Dim i As Integer

		' Пробуем пойти наверх
		For i = row - 1 To 0 Step -1
			' In each direction only the nearest basis cell is tried.
			If m_cells(i, column).is_base Then
				If Not VisitHelper(i, column) Then
					Exit For
				End If
				Return True
			End If
		Next

		' Пробуем пойти вниз
		For i = row + 1 To m_store_caps.Length - 1
			If m_cells(i, column).is_base Then
				If Not VisitHelper(i, column) Then
					Exit For
				End If
				Return True
			End If
		Next

		' Пробуем пойти налево
		For i = column - 1 To 0 Step -1
			If m_cells(row, i).is_base Then
				If Not VisitHelper(row, i) Then
					Exit For
				End If
				Return True
			End If
		Next

		' Пробуем пойти направо
		For i = column + 1 To m_shop_caps.Length - 1
			If m_cells(row, i).is_base Then
				If Not VisitHelper(row, i) Then
					Exit For
				End If
				Return True
			End If
		Next

		' At a dead end the cell is taken off the path before backtracking.
		m_cycle.RemoveAt(m_cycle.Count - 1)
		Return False
	End Function


	''' <summary>Вспомогательный метод для DFSHelper.</summary>
	'''  <returns>Следует ли найти остальную часть пути?</returns>
	Private Function VisitHelper(ByVal row As Integer, ByVal column As Integer) _
																As Boolean

		' Если вернулись на старт и путь уже не тривиальный, то все.
		If row = m_cycle(0).row AndAlso column = m_cycle(0).column AndAlso _
		   m_cycle.Count > 2 Then
			Return True
		End If

		' Если ячейка уже была проверена, пропускаем её.
		If m_cells(row, column).visited Then
			Return False
		End If

		m_cells(row, column).visited = True
		m_cycle.Add(New Coord(row, column))
		Return DFSHelper(row, column)
	End Function

#End Region

End Class
