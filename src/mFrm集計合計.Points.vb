' Builds SELECT statements over the URTZT table for a totals form, with one builder for each kind
' of requested figure, using NVL, DECODE and COUNT DISTINCT in the SQL text. Each subMake_SQL_
' routine resets the shared string fields mstrSQL_Head, _Item, _From, _Where and _Group. It then
' applies the company and DELDATE filters and calls subTable_Chk_Clear, subURTZT00_基本, a
' kind-specific _Item routine and subURTZT00_Where in that order, before joining the pieces into
' mstrSQL. The _Item routines walk the gPara明細 flags and append one aliased column per flagged
' index, named mstr取得(int取得) joined to mstr明細(i); some also narrow mstrSQL_Where by DKUBN. The
' latest-point builder also joins a grouped subquery held in mstrSQL_From1 and mstrSQL_Where1.
Partial Public Class mFrm集計合計
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' A key range entry. The latest-point subquery reads lngTo of the date entry as an exclusive
	''' upper limit, and lngFrom of the customer entry as an exact match.
	''' </summary>
	Public Structure 基本項目
		Dim intGroup As Integer
		Dim blnWhereFlag As Boolean
		Dim lngFrom As Long
		Dim lngTo As Long
	End Structure

	''' <summary>
	''' One flag per detail index. Every _Item routine tests blnGetFlag at index i to decide whether
	''' column i is emitted.
	''' </summary>
	Public Structure 明細項目
		Dim blnGetFlag As Boolean
	End Structure

	Public Structure 取得項目
		Dim blnGetFlag As Boolean

		Dim intTotal41 As Integer

		Dim intTotal42 As Integer

		Dim intTotal43 As Integer

		Dim intTotal44 As Integer

		Dim intTotal45 As Integer

		Dim intTotal46 As Integer

		Dim intTotal47 As Integer

		Dim intTotal48 As Integer

		Dim intTotal49 As Integer
	End Structure

	Public Structure ヒント項目
		Dim strHinto As String
	End Structure

	Public Structure ソート項目
		Dim blnSort_Flag As Boolean
		Dim strSort_Name As String
		Dim intSort_Type As Integer
	End Structure

	'------------------------------------------------------------------------------------------------------------------------------------------------------------
	'- URTZT集計Item項目				                                                                                                     -
	'------------------------------------------------------------------------------------------------------------------------------------------------------------

	Private Sub subURTZT01_Item(ByVal int取得 As Integer)

		' Maps the requested figure code to a DKUBN filter. Codes 5 to 14 become DKUBN 1 to 10,
		' and codes 51 to 60 become DKUBN 11 to 20, so int取得 = 53 appends DKUBN = 13. Any other
		' code appends no DKUBN condition, and the item step below still runs.
		Select Case int取得
			Case 5 '売上
				mstrSQL_Where += "  AND A.DKUBN  = 1 "

			Case 6 '課売上
				mstrSQL_Where += "  AND A.DKUBN  = 2 "

			Case 7 '免売上
				mstrSQL_Where += "  AND A.DKUBN  = 3 "

			Case 8 ' 売上返
				mstrSQL_Where += "  AND A.DKUBN  = 4 "

			Case 9 '課売上返
				mstrSQL_Where += "  AND A.DKUBN  = 5 "

			Case 10 '免売上返
				mstrSQL_Where += "  AND A.DKUBN  = 6 "

			Case 11 '値引 
				mstrSQL_Where += "  AND A.DKUBN  = 7 "

			Case 12 '課値引
				mstrSQL_Where += "  AND A.DKUBN  = 8 "

			Case 13 '免値引
				mstrSQL_Where += "  AND A.DKUBN  = 9 "

			Case 14 'ポイント値引
				mstrSQL_Where += "  AND A.DKUBN  = 10 "

			Case 51 ' 外税額
				mstrSQL_Where += "  AND A.DKUBN  = 11 "

			Case 52 '内税額
				mstrSQL_Where += "  AND A.DKUBN  = 12 "

			Case 53 ' 税込額
				mstrSQL_Where += "  AND A.DKUBN  = 13 "

			Case 54 ' 課売上外税額
				mstrSQL_Where += "  AND A.DKUBN  = 14 "

			Case 55 ' 課売上内税額
				mstrSQL_Where += "  AND A.DKUBN  = 15 "

			Case 56 '課売上税込額
				mstrSQL_Where += "  AND A.DKUBN  = 16 "

			Case 57 '課値引外税額
				mstrSQL_Where += "  AND A.DKUBN  = 17 "

			Case 58 '課値引内税額
				mstrSQL_Where += "  AND A.DKUBN  = 18 "

			Case 59 '課値引税込額
				mstrSQL_Where += "  AND A.DKUBN  = 19 "

			Case 60 '課値引外税額
				mstrSQL_Where += "  AND A.DKUBN  = 20 "

		End Select

		' Item部
		subItem01_通常(int取得)

	End Sub


	' 通常Item
	Private Sub subItem01_通常(ByVal int取得 As Integer)

		Dim i As Integer
		Dim strDATA As String
		Dim strItem As String

		' strDATA is the alias prefix for every column this call emits. With i = 5 the alias is
		' mstr取得(int取得) followed by mstr明細(5).
		strDATA = mstr取得(int取得)

		' Index 0 is skipped. Indices beyond 30 match no Case and add nothing.
		For i = 1 To gPara明細.Length - 1
			If gPara明細(i).blnGetFlag = True Then

				strItem = strDATA & mstr明細(i)

				' Visual Basic cases do not fall through, so each empty Case emits nothing. Here
				' only indices 5, 11, 12 and 22 can add a column.
				Select Case i
					Case 29
					Case 30
					Case 1
					Case 2
					Case 3
					Case 4
					Case 5
						mstrSQL_Item += " ,SUM(NVL(A.DATA1  ,0 )) AS " & strItem
					Case 6
					Case 7
					Case 8
					Case 9
					Case 10
					Case 11
						' Indices 11 and 12 read from alias B, and only when gblnTender_TAX is
						' set. The FROM text used with this routine must then supply a table named
						' B.
						If gblnTender_TAX Then
							'消費税 外税額
							mstrSQL_Item += " ,SUM(NVL(B.DATA10  ,0 )) AS " & strItem
						End If
					Case 12
						If gblnTender_TAX Then
							'消費税 内税額
							mstrSQL_Item += " ,SUM(NVL(B.DATA11  ,0 )) AS " & strItem
						End If
					Case 13
					Case 14
					Case 15
					Case 16
					Case 17
					Case 18
					Case 19
					Case 20
					Case 21
					Case 22
						' Net customer count: distinct customers on KUBN 1 rows plus those on KUBN
						' 12, minus those on KUBN 11 and KUBN 2. With 3 distinct customers on KUBN
						' 1, 1 on 12, 1 on 11 and none on 2, the column is 3 + 1 - 1 - 0 = 3.
						' DECODE yields null for other KUBN values, and COUNT ignores nulls.
						mstrSQL_Item += " , + NVL(COUNT(DISTINCT (DECODE(A.KUBN,1,A.KYAKU))),0)  "
						mstrSQL_Item += "   + NVL(COUNT(DISTINCT (DECODE(A.KUBN,12,A.KYAKU))),0)  "
						mstrSQL_Item += "   - NVL(COUNT(DISTINCT (DECODE(A.KUBN,11,A.KYAKU))),0)  "
						mstrSQL_Item += "   - NVL(COUNT(DISTINCT (DECODE(A.KUBN,2,A.KYAKU))),0) AS " & strItem
					Case 23
					Case 24
					Case 25
					Case 26
					Case 27
					Case 28
				End Select
			End If
		Next
	End Sub

	'------------------------------------------------------------------------------------------------------------------------------------------------------------
	'- URTZT４項目		                                                                                                                     -
	'------------------------------------------------------------------------------------------------------------------------------------------------------------

	Private Sub subMake_SQL_URTZT24(ByVal int取得 As Integer)

		' Every piece is reset first because these fields are shared by all builders, and the
		' _Item and _Where steps append to them with +=.
		mstrSQL = ""
		mstrSQL_Head = " SELECT "
		mstrSQL_Item = ""
		mstrSQL_From = " FROM  URTZT A "
		' Company filter. When gblnKAISYA_FT is False it matches one company; otherwise it matches
		' the inclusive range gintKAISYA_F to gintKAISYA_T, for example BETWEEN 1 AND 3. A null
		' KAISYA counts as 0.
		If gblnKAISYA_FT = False Then
			mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) = " & gintIni会社
		Else
			mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) BETWEEN " & gintKAISYA_F & " AND " & gintKAISYA_T
		End If
		mstrSQL_Where &= " AND A.DELDATE = 0 "
		' Restricts to KUBN 24 rows. The item routine for this kind adds no DKUBN condition.
		mstrSQL_Where += "  AND  A.KUBN   = 24 "
		mstrSQL_Group = ""


		'出力項目
		subTable_Chk_Clear()

		'基本項目(KEY項目　日付範囲指定・グループ・店舗　顧客範囲指定)
		Call subURTZT00_基本()

		'取得項目
		Call subURTZT24_Item(int取得)

		' Runs after the item step, so any DKUBN conditions the item routines append to
		' mstrSQL_Where come ahead of whatever this step adds.
		Call subURTZT00_Where()

		' Item fragments begin with a comma, so the SELECT list must already hold a leading column
		' for the statement to parse.
		mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

	End Sub

	Private Sub subURTZT24_Item(ByVal int取得 As Integer)
		Dim i As Integer
		Dim strDATA As String
		Dim strItem As String

		strDATA = mstr取得(int取得)

		For i = 1 To gPara明細.Length - 1
			If gPara明細(i).blnGetFlag = True Then

				strItem = strDATA & mstr明細(i)

				' Only index 5 produces a column here: the summed DATA1 of the KUBN 24 rows.
				Select Case i
					Case 29
					Case 30
					Case 1
					Case 2
					Case 3
					Case 4
					Case 5
						mstrSQL_Item += " ,SUM(NVL(A.DATA1  ,0 )) AS " & strItem
					Case 6
					Case 7
					Case 8
					Case 9
					Case 10
					Case 11
					Case 12
					Case 13
					Case 14
					Case 15
					Case 16
					Case 17
					Case 18
					Case 19
					Case 20
					Case 21
					Case 22
					Case 23
					Case 24
					Case 25
					Case 26
					Case 27
					Case 28
				End Select
			End If
		Next
	End Sub

	'------------------------------------------------------------------------------------------------------------------------------------------------------------
	'- URTZT28項目		                                                                                                                     -
	'------------------------------------------------------------------------------------------------------------------------------------------------------------

	Private Sub subMake_SQL_URTZT28(ByVal int取得 As Integer)

		mstrSQL = ""
		mstrSQL_Head = " SELECT "
		mstrSQL_Item = ""
		mstrSQL_From = " FROM  URTZT A "
		If gblnKAISYA_FT = False Then
			mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) = " & gintIni会社
		Else
			mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) BETWEEN " & gintKAISYA_F & " AND " & gintKAISYA_T
		End If
		mstrSQL_Where &= " AND A.DELDATE = 0 "
		' Keeps KUBN 28 rows; subURTZT28_Item narrows them further to DKUBN 28.
		mstrSQL_Where += "  AND  A.KUBN   = 28 "
		mstrSQL_Group = ""

		'出力項目
		subTable_Chk_Clear()

		'基本項目(KEY項目　日付範囲指定・グループ・店舗　顧客範囲指定)
		Call subURTZT00_基本()

		'取得項目
		Call subURTZT28_Item(int取得)

		Call subURTZT00_Where()

		mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

	End Sub

	Private Sub subURTZT28_Item(ByVal int取得 As Integer)
		' Appended before the loop, so the DKUBN 28 filter applies no matter which flags are set.
		mstrSQL_Where += "  AND A.DKUBN  = 28 "

		Dim i As Integer
		Dim strDATA As String
		Dim strItem As String

		strDATA = mstr取得(int取得)

		For i = 1 To gPara明細.Length - 1
			If gPara明細(i).blnGetFlag = True Then

				strItem = strDATA & mstr明細(i)

				' Indices 11 and 12 sum DATA11 and DATA12, and indices 17, 18 and 19 sum DATA2,
				' DATA3 and DATA4. All other indices add nothing.
				Select Case i
					Case 29
					Case 30
					Case 1
					Case 2
					Case 3
					Case 4
					Case 5
					Case 6
					Case 7
					Case 8
					Case 9
					Case 10
					Case 11
						mstrSQL_Item += " ,SUM(NVL(A.DATA11 ,0 )) AS " & strItem
					Case 12
						mstrSQL_Item += " ,SUM(NVL(A.DATA12 ,0 )) AS " & strItem
					Case 13
					Case 14
					Case 15
					Case 16
					Case 17
						mstrSQL_Item += " ,SUM(NVL(A.DATA2  ,0 )) AS " & strItem
					Case 18
						mstrSQL_Item += " ,SUM(NVL(A.DATA3  ,0 )) AS " & strItem
					Case 19
						mstrSQL_Item += " ,SUM(NVL(A.DATA4  ,0 )) AS " & strItem
					Case 20
					Case 21
					Case 22
					Case 23
					Case 24
					Case 25
					Case 26
					Case 27
					Case 28
				End Select
			End If
		Next
	End Sub

	'------------------------------------------------------------------------------------------------------------------------------------------------------------
	'- URTZT Point項目		                                                                                                                 -
	'------------------------------------------------------------------------------------------------------------------------------------------------------------

	Private Sub subMake_SQL_URTZT_POINT(ByVal int取得 As Integer)

		mstrSQL = ""
		mstrSQL_Head = " SELECT "
		mstrSQL_Item = ""
		mstrSQL_From = " FROM  URTZT A "
		If gblnKAISYA_FT = False Then
			mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) = " & gintIni会社
		Else
			mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) BETWEEN " & gintKAISYA_F & " AND " & gintKAISYA_T
		End If
		mstrSQL_Where &= " AND A.DELDATE = 0 "
		' Point rows come from both KUBN 1 and 2 with DKUBN 28, unlike the single-KUBN builders.
		mstrSQL_Where += "  AND  A.KUBN IN ( 1,2 ) "
		mstrSQL_Where += "  AND A.DKUBN  = 28 "
		mstrSQL_Group = ""

		'出力項目
		subTable_Chk_Clear()

		'基本項目(KEY項目　日付範囲指定・グループ・店舗　顧客範囲指定)
		Call subURTZT00_基本()

		'取得項目
		Call subURTZT12_Item(int取得)

		Call subURTZT00_Where()

		mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

	End Sub

	Private Sub subURTZT12_Item(ByVal int取得 As Integer)
		Dim i As Integer
		Dim strDATA As String
		Dim strItem As String

		strDATA = mstr取得(int取得)

		For i = 1 To gPara明細.Length - 1
			If gPara明細(i).blnGetFlag = True Then

				strItem = strDATA & mstr明細(i)

				' Indices 1 to 13 map straight onto DATA1 to DATA13, so flag 7 emits
				' SUM(NVL(A.DATA7,0)). Indices 14 to 30 emit nothing.
				Select Case i
					Case 29
					Case 30
					Case 1
						mstrSQL_Item += " ,SUM(NVL(A.DATA1  ,0 )) AS " & strItem
					Case 2
						mstrSQL_Item += " ,SUM(NVL(A.DATA2  ,0 )) AS " & strItem
					Case 3
						mstrSQL_Item += " ,SUM(NVL(A.DATA3  ,0 )) AS " & strItem
					Case 4
						mstrSQL_Item += " ,SUM(NVL(A.DATA4  ,0 )) AS " & strItem
					Case 5
						mstrSQL_Item += " ,SUM(NVL(A.DATA5  ,0 )) AS " & strItem
					Case 6
						mstrSQL_Item += " ,SUM(NVL(A.DATA6  ,0 )) AS " & strItem
					Case 7
						mstrSQL_Item += " ,SUM(NVL(A.DATA7  ,0 )) AS " & strItem
					Case 8
						mstrSQL_Item += " ,SUM(NVL(A.DATA8  ,0 )) AS " & strItem
					Case 9
						mstrSQL_Item += " ,SUM(NVL(A.DATA9  ,0 )) AS " & strItem
					Case 10
						mstrSQL_Item += " ,SUM(NVL(A.DATA10 ,0 )) AS " & strItem
					Case 11
						mstrSQL_Item += " ,SUM(NVL(A.DATA11 ,0 )) AS " & strItem
					Case 12
						mstrSQL_Item += " ,SUM(NVL(A.DATA12 ,0 )) AS " & strItem
					Case 13
						mstrSQL_Item += " ,SUM(NVL(A.DATA13 ,0 )) AS " & strItem
					Case 14
					Case 15
					Case 16
					Case 17
					Case 18
					Case 19
					Case 20
					Case 21
					Case 22
					Case 23
					Case 24
					Case 25
					Case 26
					Case 27
					Case 28
				End Select
			End If
		Next
	End Sub

	'------------------------------------------------------------------------------------------------------------------------------------------------------------
	'- 最終Point項目	                                                                                                                     -
	'------------------------------------------------------------------------------------------------------------------------------------------------------------

	Private Sub subMake_SQL_最終Point(ByVal int取得 As Integer)

		' Pieces are reset to Nothing. String concatenation treats Nothing as empty, so the +=
		' appends in the helpers start from a blank value, and mstrSQL_From1 carries no text from
		' an earlier call.
		mstrSQL = Nothing
		mstrSQL_Head = " SELECT "
		mstrSQL_Item = Nothing
		mstrSQL_From = " FROM  URTZT A "
		mstrSQL_From1 = Nothing
		If gblnKAISYA_FT = False Then
			mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) = " & gintIni会社
		Else
			mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) BETWEEN " & gintKAISYA_F & " AND " & gintKAISYA_T
		End If
		mstrSQL_Where &= " AND A.DELDATE = 0 "
		mstrSQL_Group = Nothing

		'出力項目
		subTable_Chk_Clear()

		'基本項目(KEY項目　日付範囲指定・グループ・店舗　顧客範囲指定)
		Call subURTZT00_基本()

		' Item, From1, Where and Where1 run in this order. From1 and Where1 live in separate
		' fields that are joined into mstrSQL below, so they leave mstrSQL_From and mstrSQL_Where
		' untouched.
		Call subURTZT最終Point_Item(int取得)

		Call subURTZT最終Point_From1(int取得)

		Call subURTZT00_Where()

		Call subURTZT最終Point_Where1(int取得)

		' Produces SELECT items FROM URTZT A, (subquery) C, followed by the main WHERE and then
		' the Where1 join terms. Those terms begin with AND, so they must come after
		' mstrSQL_Where.
		mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & ", " & mstrSQL_From1 & mstrSQL_Where & mstrSQL_Where1 & mstrSQL_Group

	End Sub

	Private Sub subURTZT最終Point_Item(ByVal int取得 As Integer)
		mstrSQL_Where += "  AND A.DKUBN  = 28 "

		Dim i As Integer
		Dim strDATA As String
		Dim strItem As String

		strDATA = mstr取得(int取得)

		For i = 1 To gPara明細.Length - 1
			If gPara明細(i).blnGetFlag = True Then

				strItem = strDATA & mstr明細(i)

				' Indices 11 and 12 sum DATA11 and DATA12. Indices 16 to 20 instead return DATA1
				' to DATA5 of each matched row, without aggregation.
				Select Case i
					Case 29
					Case 30
					Case 1
					Case 2
					Case 3
					Case 4
					Case 5
					Case 6
					Case 7
					Case 8
					Case 9
					Case 10
					Case 11
						mstrSQL_Item += " ,SUM(NVL(A.DATA11 ,0 )) AS " & strItem
					Case 12
						mstrSQL_Item += " ,SUM(NVL(A.DATA12 ,0 )) AS " & strItem
					Case 13
					Case 14
					Case 15
					Case 16
						mstrSQL_Item += "  NVL(A.DATA1  ,0 ) AS " & strItem
					Case 17
						mstrSQL_Item += " ,NVL(A.DATA2  ,0 ) AS " & strItem
					Case 18
						mstrSQL_Item += " ,NVL(A.DATA3  ,0 ) AS " & strItem
					Case 19
						mstrSQL_Item += " ,NVL(A.DATA4  ,0 ) AS " & strItem
					Case 20
						mstrSQL_Item += " ,NVL(A.DATA5  ,0 ) AS " & strItem
					Case 21
					Case 22
					Case 23
					Case 24
					Case 25
					Case 26
					Case 27
					Case 28
				End Select
			End If
		Next
	End Sub

	''' <summary>
	''' Builds derived table C from the not-deleted DKUBN 28 rows of one customer, grouped by the
	''' five key columns. TIMES is S_DATE * 1000000 + UTIME, so S_DATE 100 and UTIME 123456 give
	''' 100123456. The company condition repeats the outer one, so both sides cover the same
	''' companies.
	''' </summary>
	Private Sub subURTZT最終Point_From1(ByVal int取得 As Integer)
		mstrSQL_From1 += "  (SELECT NVL(B.S_DATE,0) AS S_DATE,"
		mstrSQL_From1 += "          NVL(B.TENPO, 0) AS TENPO, "
		mstrSQL_From1 += "          NVL(B.REGNO, 0) AS REGNO, "
		mstrSQL_From1 += "          NVL(B.DENP,  0) AS DENP,  "
		mstrSQL_From1 += "          NVL(B.GYO,   0) AS GYO,   "
		mstrSQL_From1 += "          MAX(NVL(B.S_DATE,0) * 1000000 + NVL(B.UTIME,0)) AS TIMES"
		mstrSQL_From1 += "   FROM  URTZT B"
		If gblnKAISYA_FT = False Then
			mstrSQL_From1 += " WHERE  NVL(B.KAISYA, 0 ) = " & gintIni会社
		Else
			mstrSQL_From1 += " WHERE  NVL(B.KAISYA, 0 ) BETWEEN " & gintKAISYA_F & " AND " & gintKAISYA_T
		End If
		' The date bound is exclusive, and the customer test is an exact match on lngFrom only;
		' lngTo of the customer entry is not read here.
		mstrSQL_From1 += "     AND B.S_DATE < " & gPara基本(C_日付).lngTo
		mstrSQL_From1 += "     AND B.KYAKU  = " & gPara基本(C_顧客).lngFrom
		mstrSQL_From1 += "     AND B.DKUBN  = 28"
		mstrSQL_From1 += "     AND B.DELDATE = 0"
		mstrSQL_From1 += "   GROUP BY B.S_DATE, B.TENPO, B.REGNO, B.DENP, B.GYO"
		mstrSQL_From1 += "  ) C"
	End Sub

	''' <summary>
	''' Joins A to C on the five key columns. C's key columns were wrapped in NVL(...,0), but A's
	''' were not, so an A row with a null key matches no C row.
	''' </summary>
	Private Sub subURTZT最終Point_Where1(ByVal int取得 As Integer)
		mstrSQL_Where1 += "  AND  A.S_DATE = C.S_DATE"
		mstrSQL_Where1 += "  AND  A.TENPO  = C.TENPO "
		mstrSQL_Where1 += "  AND  A.REGNO  = C.REGNO "
		mstrSQL_Where1 += "  AND  A.DENP   = C.DENP  "
		mstrSQL_Where1 += "  AND  A.GYO    = C.GYO   "
	End Sub

	'------------------------------------------------------------------------------------------------------------------------------------------------------------
	'- 顧客数                                                                                                                     -
	'------------------------------------------------------------------------------------------------------------------------------------------------------------

	Private Sub subMake_SQL_顧客数(ByVal int取得 As Integer)

		mstrSQL = ""
		mstrSQL_Head = " SELECT "
		mstrSQL_Item = ""
		mstrSQL_From = " FROM  URTZT A "
		If gblnKAISYA_FT = False Then
			mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) = " & gintIni会社
		Else
			mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) BETWEEN " & gintKAISYA_F & " AND " & gintKAISYA_T
		End If
		mstrSQL_Where &= " AND A.DELDATE = 0 "
		' Fetches only the four KUBN values that the net customer count reads.
		mstrSQL_Where += "  AND A.KUBN  IN ( 1 , 11 , 2 , 12 ) "
		mstrSQL_Group = ""

		'出力項目
		subTable_Chk_Clear()

		'基本項目(KEY項目　日付範囲指定・グループ・店舗　顧客範囲指定)
		Call subURTZT00_基本()

		'取得項目
		Call subURTZT顧客数_Item(int取得)

		Call subURTZT00_Where()

		mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_Where & mstrSQL_Group

	End Sub

	Private Sub subURTZT顧客数_Item(ByVal int取得 As Integer)

		' Keeps only DKUBN 0 rows with a positive customer number, so rows without a customer code
		' never enter the distinct counts.
		mstrSQL_Where += "  AND A.DKUBN  = 0 "
		mstrSQL_Where += "  AND A.KYAKU  > 0 "

		Dim i As Integer
		Dim strDATA As String
		Dim strItem As String

		strDATA = mstr取得(int取得)

		' Scans indices 1 to 25 whatever the length of gPara明細, so the array needs an upper bound
		' of at least 25. Only index 22 emits a column, and the Case labels above 25 are never
		' reached.
		For i = 1 To 25
			If gPara明細(i).blnGetFlag = True Then

				strItem = strDATA & mstr明細(i)

				Select Case i
					Case 29
					Case 30
					Case 1
					Case 2
					Case 3
					Case 4
					Case 5
					Case 6
					Case 7
					Case 8
					Case 9
					Case 10
					Case 11
					Case 12
					Case 13
					Case 14
					Case 15
					Case 16
					Case 17
					Case 18
					Case 19
					Case 20
					Case 21
					Case 22
						' Same net count as in subItem01_通常: distinct customers on KUBN 1 and 12
						' are added, and those on KUBN 11 and 2 are subtracted. The NVL around
						' each COUNT keeps every term numeric.
						mstrSQL_Item += " , + NVL(COUNT(DISTINCT (DECODE(A.KUBN,1,A.KYAKU))),0)  "
						mstrSQL_Item += "   + NVL(COUNT(DISTINCT (DECODE(A.KUBN,12,A.KYAKU))),0)  "
						mstrSQL_Item += "   - NVL(COUNT(DISTINCT (DECODE(A.KUBN,11,A.KYAKU))),0)  "
						mstrSQL_Item += "   - NVL(COUNT(DISTINCT (DECODE(A.KUBN,2,A.KYAKU))),0) AS " & strItem
					Case 23
					Case 24
					Case 25
					Case 26
					Case 27
					Case 28
				End Select
			End If
		Next
	End Sub

End Class
