' Builds SELECT statements over the URTZT table for this aggregation form, using Oracle functions
' such as NVL and DECODE. The statement is kept as five string pieces (head, items, from, where,
' group), which are reset and then joined into mstrSQL. subMake_SQL_URTZT00 and
' subMake_SQL_URTZT01 each set the company, deletion and send-flag conditions, then call a
' grouping step, an item step and a filter step in that order. The grouping step writes each
' chosen base code into both the SELECT head and GROUP BY. The item step appends aggregate columns
' that each begin with a comma, and the filter step appends AND conditions taken from gPara基本.
Option Strict Off
Option Explicit On

Imports clsCommDB
Imports clsSNAME
Imports clsKMF

Partial Public Class mFrm集計合計
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Highest base code. subURTZT00_Where loops from 1 to this value, and this code selects and
	''' filters the DATA2 column.
	''' </summary>
	Private Const C_基本 As Integer = 31
	Public mblnTenpoFree As Boolean
	''' <summary>
	''' Appended straight after "A.TENPO" when mblnTenpoFree is true, so it must carry its own
	''' operator, for example an IN list.
	''' </summary>
	Public mstrWhereInTenpo As String
	Public mblnTantoFree As Boolean
	''' <summary>
	''' Appended straight after "A.TANTO" when mblnTantoFree is true, so it must carry its own
	''' operator.
	''' </summary>
	Public mstrWhereInTanto As String
	''' <summary>
	''' 0 sums DATA1 as stored. 1 adds DATA1 of KUBN 1 rows and subtracts DATA1 of KUBN 2 rows.
	''' </summary>
	Public gintHenpin_Kyaku As Integer
	Public gblnSendFlag_U As Boolean
	Public gintSendFlag_U As Integer
	''' <summary>
	''' Base code of the time band. When it is grouped, each row is matched to a band through
	''' F.EVALUE1 and F.EVALUE2.
	''' </summary>
	Private Const C_時間帯 As Integer = 18
	''' <summary>
	''' Company used when gblnKAISYA_FT is false; otherwise the range from gintKAISYA_F to
	''' gintKAISYA_T applies.
	''' </summary>
	Public gintIni会社 As Integer
	''' <summary>
	''' Last index of mintGroup read by the grouping step; entry 0 opens the GROUP BY clause.
	''' </summary>
	Private mintGROUP_Max As Integer
	Private mstrSQL As String
	Private mstrSQL_Head As String
	Private mstrSQL_Item As String
	Private mstrSQL_From As String
	Private mstrSQL_Where As String
	Private mstrSQL_Group As String
	''' <summary>
	''' int取得 1, 2 or 3 picks the KUBN set and the alias prefix for the item columns. The base WHERE
	''' starts with the company condition, so every later condition can begin with AND.
	''' </summary>
	Private Sub subMake_SQL_URTZT00(ByVal int取得 As Integer)

		mstrSQL = ""
		mstrSQL_Head = " SELECT "
		mstrSQL_Item = ""
		mstrSQL_From = " FROM  URTZT A "
		If gblnKAISYA_FT = False Then
			mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) = " & gintIni会社
		Else
			mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) BETWEEN " & gintKAISYA_F & " AND " & gintKAISYA_T
		End If
		mstrSQL_Where = mstrSQL_Where & " AND A.DELDATE = 0 "
		If gblnSendFlag_U = True Then
			mstrSQL_Where = mstrSQL_Where & " AND A.SENDFLAG = " & gintSendFlag_U
		End If
		mstrSQL_Group = ""
		' Runs before the three steps below, which each test blnTable before calling a routine
		' that adds a joined table.
		Call subTable_Chk_Clear()
		' Order matters. Group columns must be in mstrSQL_Head before the items, because every
		' item begins with a comma and follows the last group column.
		Call subURTZT00_基本()
		Call subURTZT00_Item(int取得)
		Call subURTZT00_Where()

		mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_Where & mstrSQL_Group
	End Sub
	''' <summary>
	''' Walks mintGroup(0..mintGROUP_Max). For each base code it appends NVL(column, 0) with alias
	''' mstr基本(code) to the head, and the column itself to GROUP BY. Example: mintGroup = {3, 1}
	''' gives " SELECT NVL(A.TENPO,0) AS … , NVL(A.S_DATE,0) AS …" and " GROUP BY A.TENPO ,
	''' A.S_DATE".
	''' </summary>
	Private Sub subURTZT00_基本()
		Dim int基本 As Integer

		For intncnt As Integer = 0 To mintGROUP_Max
			int基本 = mintGroup(intncnt)
			' Entry 0 opens GROUP BY with no leading comma. Later entries get a comma only when
			' their code emits a column below.
			If intncnt = 0 Then
				mstrSQL_Group = mstrSQL_Group & " GROUP BY  "
			Else
				' The four Select blocks below together list every code that emits a column. Codes
				' 6 to 10, 14, 17, 19 and 21 emit nothing and so get no comma.
				Select Case int基本
					Case 1, 2, 3, 4, 5, 11, 12, 13, 15, 16, 18, 20, 22, 23, 24, 25
						mstrSQL_Head = mstrSQL_Head & " , "
						mstrSQL_Group = mstrSQL_Group & " , "
				End Select

				Select Case int基本
					Case 26, 27, 28, 29
						mstrSQL_Head = mstrSQL_Head & " , "
						mstrSQL_Group = mstrSQL_Group & " , "
				End Select


				Select Case int基本
					Case 30
						mstrSQL_Head = mstrSQL_Head & " , "
						mstrSQL_Group = mstrSQL_Group & " , "
				End Select

				Select Case int基本
					Case C_基本
						mstrSQL_Head = mstrSQL_Head & " , "
						mstrSQL_Group = mstrSQL_Group & " , "
				End Select
			End If
			Select Case int基本
				Case 1
					mstrSQL_Head = mstrSQL_Head & " NVL(A.S_DATE,  0 ) AS  " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " A.S_DATE "
				Case 2
					mstrSQL_Head = mstrSQL_Head & " NVL(A.UTIME,  0 ) AS  " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " A.UTIME "
				Case 3
					mstrSQL_Head = mstrSQL_Head & " NVL(A.TENPO,  0 ) AS " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " A.TENPO "
				Case 4
					mstrSQL_Head = mstrSQL_Head & " NVL(A.REGNO,  0 ) AS " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " A.REGNO "
				Case 5
					' Unlike the other A columns, the NVL expression itself is grouped, matching
					' the NVL form used in the company condition.
					mstrSQL_Head = mstrSQL_Head & " NVL(A.KAISYA, 0 ) AS " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " NVL(A.KAISYA, 0 ) "
				Case 6
				Case 7
				Case 8
				Case 9
				Case 10
				Case 11
					' The alias follows without AS, which the SQL syntax also accepts.
					mstrSQL_Head = mstrSQL_Head & " NVL(A.TANTO,  0 )  " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " A.TANTO "
				Case 12
					mstrSQL_Head = mstrSQL_Head & " NVL(A.KYAKU,  0 ) AS " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " A.KYAKU "
				Case 13
					mstrSQL_Head = mstrSQL_Head & " NVL(A.KYKSO,  0 ) AS " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " A.KYKSO "
				Case 14
				Case 15
					mstrSQL_Head = mstrSQL_Head & " NVL(A.REGNO,  0 ) AS " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " A.REGNO "
				Case 16
					mstrSQL_Head = mstrSQL_Head & " NVL(A.DENP,   0 ) AS " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " A.DENP "
				Case 17
				Case 18
					' Columns of alias F need the time-zone table, which subTimeZone_Add adds only
					' while blnTable(4) is false.
					mstrSQL_Head = mstrSQL_Head & " NVL(F.ESUB,  0 ) AS " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " NVL(F.ESUB ,0) "
					If blnTable(4) = True Then
					Else
						Call subTimeZone_Add()
					End If
				Case 19
				Case 20
					' Columns of alias G need the table added by subKMF_Add, which is called only
					' while blnTable(5) is false.
					mstrSQL_Head = mstrSQL_Head & " NVL(G.CHIKU, 0 ) AS " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " G.CHIKU "
					If blnTable(5) = True Then
					Else
						Call subKMF_Add()
					End If
				Case 21
				Case 22
					mstrSQL_Head = mstrSQL_Head & " NVL(A.DKUBN,   0 ) AS " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " A.DKUBN "
				Case 23
					mstrSQL_Head = mstrSQL_Head & " NVL(A.DATA3,   0 ) AS " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " A.DATA3 "
				Case 24
					mstrSQL_Head = mstrSQL_Head & " NVL(I.GRUP,  0 ) AS " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " NVL(I.GRUP,0) "
					If blnTable(7) = True Then
					Else
						Call subTENPO_ADD()
					End If
				Case 25
					mstrSQL_Head = mstrSQL_Head & " NVL(I.GYOUTAICD,  0 ) AS " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " NVL(I.GYOUTAICD,0) "
					If blnTable(7) = True Then
					Else
						Call subTENPO_ADD()
					End If
				Case 26
					mstrSQL_Head = mstrSQL_Head & " NVL(A.DATA8,   0 ) AS " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " A.DATA8 "
				Case 27
					mstrSQL_Head = mstrSQL_Head & " NVL(A.DATA9,   0 ) AS " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " A.DATA9 "
				Case 28
					mstrSQL_Head = mstrSQL_Head & " NVL(A.DATA10,   0 ) AS " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " A.DATA10 "
				Case 29
					mstrSQL_Head = mstrSQL_Head & " NVL(A.DATA11,   0 ) AS " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " A.DATA11 "
				Case 30
					mstrSQL_Head = mstrSQL_Head & " NVL(A.SETDATE , 0 ) AS " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " A.SETDATE "
				Case C_基本
					mstrSQL_Head = mstrSQL_Head & " NVL(A.DATA2 ,   0 ) AS " & mstr基本(int基本)
					mstrSQL_Group = mstrSQL_Group & " A.DATA2  "
			End Select
		Next
	End Sub
	''' <summary>
	''' Adds DKUBN = 0 and the KUBN set chosen by int取得, then the aggregate columns. For an int取得
	''' outside 1 to 3, only the DKUBN condition is added and no item columns follow.
	''' </summary>
	Private Sub subURTZT00_Item(ByVal int取得 As Integer)
		mstrSQL_Where = mstrSQL_Where & "  AND A.DKUBN  = 0 "
		Select Case int取得
			Case 1
				mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  IN ( 1 , 11 ) "

				Call subItem00_通常(int取得)

			Case 2
				mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  IN ( 2 , 12 ) "

				Call subItem00_通常(int取得)

			Case 3
				mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  IN ( 1, 2 , 11 , 12 ) "

				Call subItem00_通常(int取得)

		End Select
	End Sub
	''' <summary>
	''' For each detail index from 1 whose blnGetFlag is set, appends one aggregate with alias
	''' mstr取得(int取得) &amp; mstr明細(index); index 0 is never read. Each fragment begins with a comma,
	''' so at least one group column must come before it in the head.
	''' </summary>
	Private Sub subItem00_通常(ByVal int取得 As Integer)
		Dim Strタイトル As String


		Dim str取得 As String
		str取得 = mstr取得(int取得)

		For intncnt As Integer = 1 To gPara明細.Length - 1
			If gPara明細(intncnt).blnGetFlag = True Then
				Strタイトル = str取得 & mstr明細(intncnt)
				Select Case intncnt
					Case 29
					Case 30

					Case 1
						Select Case gintHenpin_Kyaku
							Case 0
								mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA1  ,0 )) AS " & Strタイトル
							Case 1
								' With mode 1, a KUBN 1 row with DATA1 5 and a KUBN 2 row with
								' DATA1 2 give 5 - 2 = 3. Rows of KUBN 11 or 12 take the DECODE
								' default of 0.
								mstrSQL_Item = mstrSQL_Item & " ,     + NVL(SUM(DECODE(A.KUBN, 1,(NVL(A.DATA1,0)),0)),0)      "
								mstrSQL_Item = mstrSQL_Item & "       + NVL(SUM(DECODE(A.KUBN, 2,(NVL(A.DATA1,0)) * -1,0)),0) "
								mstrSQL_Item = mstrSQL_Item & " AS " & Strタイトル
						End Select

					Case 2
						mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA2  ,0 )) AS " & Strタイトル
					Case 3
						Select Case int取得
							Case 1
								' Counts rows whose net value DATA3 - DATA10 - DATA11 is zero or
								' more. This column is built only for int取得 1.
								mstrSQL_Item = mstrSQL_Item & " ,+ SUM(case when (NVL(A.DATA3  ,0 )-NVL(A.DATA10 ,0 )-NVL(A.DATA11 ,0 ))>= 0 then 1 else 0 end )  AS " & Strタイトル

							Case 2
							Case 3
						End Select

					Case 4

						Select Case int取得
							Case 1
								' Counts rows whose net value is below zero. As with index 3, it
								' is built only for int取得 1.
								mstrSQL_Item = mstrSQL_Item & " ,+ SUM(case when (NVL(A.DATA3  ,0 )-NVL(A.DATA10 ,0 )-NVL(A.DATA11 ,0 ))< 0 then 1 else 0 end )  AS " & Strタイトル
							Case 2
							Case 3
						End Select
					Case 5

						' Difference of sums: a single row with DATA3 1000, DATA10 100 and DATA11
						' 50 gives 850. NVL stops a null from making the whole result null.
						mstrSQL_Item = mstrSQL_Item & " ,+SUM(NVL(A.DATA3  ,0 )) "
						mstrSQL_Item = mstrSQL_Item & "  -SUM(NVL(A.DATA10 ,0 )) "
						mstrSQL_Item = mstrSQL_Item & "  -SUM(NVL(A.DATA11 ,0 )) AS " & Strタイトル

					Case 6
						' Indexes 6 to 12 map to DATA4, DATA6, DATA7, DATA8, DATA9, DATA10 and
						' DATA11, in that order.
						mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA4  ,0 )) AS " & Strタイトル
					Case 7
						mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA6  ,0 )) AS " & Strタイトル
					Case 8
						mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA7  ,0 )) AS " & Strタイトル
					Case 9
						mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA8  ,0 )) AS " & Strタイトル
					Case 10
						mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA9  ,0 )) AS " & Strタイトル
					Case 11
						mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA10 ,0 )) AS " & Strタイトル
					Case 12
						mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DATA11 ,0 )) AS " & Strタイトル
					' Indexes 13 and up add no column.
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
					Case Else


				End Select
			End If
		Next
	End Sub
	''' <summary>
	''' For each base code from 1 to C_基本, appends filters taken from gPara基本. Most codes follow one
	''' pattern: lngFrom = lngTo gives an equality test; lngFrom 0 with lngTo at or above that
	''' code's ceiling means the whole range and adds nothing; anything else gives BETWEEN. For
	''' TENPO, 5 to 5 gives "= 5", 0 to 99999 adds nothing, and 3 to 8 gives "BETWEEN 3 AND 8".
	''' </summary>
	Private Sub subURTZT00_Where()
		Dim long開始 As Long
		Dim long終止 As Long
		For int基本 As Integer = 1 To C_基本
			' This does not depend on blnWhereFlag. When the time-band code is grouped (intGroup
			' not 99), each row is tied to its band by UTIME, and the time-zone table is joined if
			' blnTable(4) is still false.
			If gPara基本(int基本).intGroup <> 99 And int基本 = C_時間帯 Then
				mstrSQL_Where = mstrSQL_Where & "  AND  A.UTIME  BETWEEN F.EVALUE1 AND F.EVALUE2 "

				If blnTable(4) = True Then
				Else
					Call subTimeZone_Add()
				End If
			End If
			If gPara基本(int基本).blnWhereFlag = False Then
			Else
				Select Case int基本

					Case 1
						' No separate S_DATE condition is written when the C_時間 entry has its
						' where flag set.
						If gPara基本(C_時間).blnWhereFlag = True Then
						Else
							If gPara基本(int基本).lngFrom = gPara基本(int基本).lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.S_DATE = " & gPara基本(int基本).lngFrom
							Else
								If gPara基本(int基本).lngFrom = 0 And gPara基本(int基本).lngTo >= 99999999 Then
								Else
									mstrSQL_Where = mstrSQL_Where & "  AND  A.S_DATE BETWEEN " & gPara基本(int基本).lngFrom _
										 & " AND " & gPara基本(int基本).lngTo
								End If
							End If
						End If
					Case 2

						' Time is filtered only together with the C_日付 range, as one number: date
						' * 1000000 + time. For example, date 10 and time 83000 give 10083000, so
						' a six-digit time never reaches the next date's value. Without a date
						' filter, the time range adds nothing.
						If gPara基本(C_日付).blnWhereFlag = True Then

							long開始 = gPara基本(C_日付).lngFrom * 1000000 + gPara基本(int基本).lngFrom
							long終止 = gPara基本(C_日付).lngTo * 1000000 + gPara基本(int基本).lngTo
							mstrSQL_Where = mstrSQL_Where & "  AND  (A.S_DATE * 1000000) + A.UTIME  BETWEEN " & long開始 _
								 & " AND " & long終止
						Else
						End If

					Case 3

						If mblnTenpoFree = True Then

							mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO " & mstrWhereInTenpo

						Else

							If gPara基本(int基本).lngFrom = gPara基本(int基本).lngTo Then

								mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO = " & gPara基本(int基本).lngFrom
							Else
								If gPara基本(int基本).lngFrom = 0 And gPara基本(int基本).lngTo >= 99999 Then
								Else
									mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  BETWEEN " & gPara基本(int基本).lngFrom _
										 & " AND " & gPara基本(int基本).lngTo
								End If
							End If
						End If
					' Codes 4 to 10 add no condition.
					Case 4
					Case 5
					Case 6
					Case 7
					Case 8
					Case 9
					Case 10
					Case 11

						' Same pattern as TENPO: a free-form string comes first, then equality,
						' the full-range shortcut, or BETWEEN.
						If mblnTantoFree = True Then

							mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO " & mstrWhereInTanto

						Else

							If gPara基本(int基本).lngFrom = gPara基本(int基本).lngTo Then

								mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO = " & gPara基本(int基本).lngFrom
							Else
								If gPara基本(int基本).lngFrom = 0 And gPara基本(int基本).lngTo >= 9999999999999 Then
								Else
									mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO BETWEEN " & gPara基本(int基本).lngFrom _
										 & " AND " & gPara基本(int基本).lngTo
								End If
							End If
						End If
					Case 12

						If gPara基本(int基本).lngFrom = gPara基本(int基本).lngTo Then

							mstrSQL_Where = mstrSQL_Where & "  AND  A.KYAKU = " & gPara基本(int基本).lngFrom

						Else
							If gPara基本(int基本).lngFrom = 0 And gPara基本(int基本).lngTo >= 9999999999999 Then
							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  A.KYAKU BETWEEN " & gPara基本(int基本).lngFrom _
									 & " AND " & gPara基本(int基本).lngTo
							End If
						End If

					Case 13

						If gPara基本(int基本).lngFrom = gPara基本(int基本).lngTo Then

							mstrSQL_Where = mstrSQL_Where & "  AND  A.KYKSO = " & gPara基本(int基本).lngFrom

						Else
							If gPara基本(int基本).lngFrom = 0 And gPara基本(int基本).lngTo >= 999 Then
							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  A.KYKSO BETWEEN " & gPara基本(int基本).lngFrom _
									 & " AND " & gPara基本(int基本).lngTo
							End If
						End If
					Case 14
					Case 15

						If gPara基本(int基本).lngFrom = gPara基本(int基本).lngTo Then

							mstrSQL_Where = mstrSQL_Where & "  AND  A.REGNO = " & gPara基本(int基本).lngFrom

						Else
							If gPara基本(int基本).lngFrom = 0 And gPara基本(int基本).lngTo >= 9999 Then
							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  A.REGNO BETWEEN " & gPara基本(int基本).lngFrom _
									 & " AND " & gPara基本(int基本).lngTo
							End If
						End If
					Case 16
					Case 17
					Case 18
					Case 19
					Case 20

						' The full-range check comes first, so the KMF join is added only when a
						' CHIKU condition is written. NVL makes a null G.CHIKU compare as 0.
						If gPara基本(int基本).lngFrom = 0 And gPara基本(int基本).lngTo >= 99999 Then

						Else

							If blnTable(5) = True Then
							Else
								Call subKMF_Add()
							End If
							If gPara基本(int基本).lngFrom = gPara基本(int基本).lngTo Then

								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(G.CHIKU , 0) = " & gPara基本(int基本).lngFrom

							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(G.CHIKU , 0 ) BETWEEN " & gPara基本(int基本).lngFrom _
									 & " AND " & gPara基本(int基本).lngTo
							End If
						End If

					Case 21
					Case 22

						' Combined with AND with any DKUBN condition the item step has already
						' added.
						If gPara基本(int基本).lngFrom = gPara基本(int基本).lngTo Then

							mstrSQL_Where = mstrSQL_Where & "  AND  A.DKUBN = " & gPara基本(int基本).lngFrom

						Else
							If gPara基本(int基本).lngFrom = 0 And gPara基本(int基本).lngTo >= 11 Then
							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  A.DKUBN BETWEEN " & gPara基本(int基本).lngFrom _
									 & " AND " & gPara基本(int基本).lngTo
							End If
						End If
					Case 23

						If gPara基本(int基本).lngFrom = gPara基本(int基本).lngTo Then

							mstrSQL_Where = mstrSQL_Where & "  AND  A.DATA3 = " & gPara基本(int基本).lngFrom

						Else
							If gPara基本(int基本).lngFrom = 0 And gPara基本(int基本).lngTo >= 9999 Then
							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  A.DATA3 BETWEEN " & gPara基本(int基本).lngFrom _
									 & " AND " & gPara基本(int基本).lngTo
							End If
						End If
					Case 24

						If gPara基本(int基本).lngFrom = 0 And gPara基本(int基本).lngTo >= 999 Then

						Else

							If blnTable(7) = True Then
							Else
								Call subTENPO_ADD()
							End If
							If gPara基本(int基本).lngFrom = gPara基本(int基本).lngTo Then

								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) = " & gPara基本(int基本).lngFrom

							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) BETWEEN " & gPara基本(int基本).lngFrom _
									 & " AND " & gPara基本(int基本).lngTo
							End If
						End If
					Case 25
						If gPara基本(int基本).lngFrom = 0 And gPara基本(int基本).lngTo >= 999 Then

						Else

							If blnTable(7) = True Then
							Else
								Call subTENPO_ADD()
							End If
							If gPara基本(int基本).lngFrom = gPara基本(int基本).lngTo Then

								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) = " & gPara基本(int基本).lngFrom

							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) BETWEEN " & gPara基本(int基本).lngFrom _
									 & " AND " & gPara基本(int基本).lngTo
							End If
						End If
					' Codes 26 to 29 and C_基本 have no full-range shortcut, so a set where flag
					' always yields equality or BETWEEN.
					Case 26

						If gPara基本(int基本).lngFrom = gPara基本(int基本).lngTo Then

							mstrSQL_Where = mstrSQL_Where & "  AND  A.DATA8 = " & gPara基本(int基本).lngFrom

						Else

							mstrSQL_Where = mstrSQL_Where & "  AND  A.DATA8 BETWEEN " & gPara基本(int基本).lngFrom _
								 & " AND " & gPara基本(int基本).lngTo
						End If
					Case 27

						If gPara基本(int基本).lngFrom = gPara基本(int基本).lngTo Then

							mstrSQL_Where = mstrSQL_Where & "  AND  A.DATA9 = " & gPara基本(int基本).lngFrom

						Else

							mstrSQL_Where = mstrSQL_Where & "  AND  A.DATA9 BETWEEN " & gPara基本(int基本).lngFrom _
								 & " AND " & gPara基本(int基本).lngTo
						End If
					Case 28

						If gPara基本(int基本).lngFrom = gPara基本(int基本).lngTo Then

							mstrSQL_Where = mstrSQL_Where & "  AND  A.DATA10 = " & gPara基本(int基本).lngFrom

						Else

							mstrSQL_Where = mstrSQL_Where & "  AND  A.DATA10 BETWEEN " & gPara基本(int基本).lngFrom _
								 & " AND " & gPara基本(int基本).lngTo
						End If
					Case 29

						If gPara基本(int基本).lngFrom = gPara基本(int基本).lngTo Then

							mstrSQL_Where = mstrSQL_Where & "  AND  A.DATA11 = " & gPara基本(int基本).lngFrom

						Else

							mstrSQL_Where = mstrSQL_Where & "  AND  A.DATA11 BETWEEN " & gPara基本(int基本).lngFrom _
								 & " AND " & gPara基本(int基本).lngTo
						End If
					Case C_基本

						If gPara基本(int基本).lngFrom = gPara基本(int基本).lngTo Then

							mstrSQL_Where = mstrSQL_Where & "  AND  A.DATA2  = " & gPara基本(int基本).lngFrom

						Else

							mstrSQL_Where = mstrSQL_Where & "  AND  A.DATA2  BETWEEN " & gPara基本(int基本).lngFrom _
								 & " AND " & gPara基本(int基本).lngTo
						End If
				End Select
			End If
		Next int基本


	End Sub
	''' <summary>
	''' Same base and step order as subMake_SQL_URTZT00, but the KUBN set covering 1, 11, 2 and 12
	''' is fixed here. The item columns come from subURTZT01_Item, and an optional self-join is
	''' added.
	''' </summary>
	Private Sub subMake_SQL_URTZT01(ByVal int取得 As Integer)


		mstrSQL = ""
		mstrSQL_Head = " SELECT "
		mstrSQL_Item = ""
		mstrSQL_From = " FROM  URTZT A "

		If gblnKAISYA_FT = False Then
			mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) = " & gintIni会社
		Else
			mstrSQL_Where = " WHERE  NVL(A.KAISYA, 0 ) BETWEEN " & gintKAISYA_F & " AND " & gintKAISYA_T
		End If

		mstrSQL_Where = mstrSQL_Where & " AND A.DELDATE = 0 "

		mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  IN ( 1 , 11 , 2 , 12 ) "


		If gblnSendFlag_U = True Then
			mstrSQL_Where = mstrSQL_Where & " AND A.SENDFLAG = " & gintSendFlag_U
		End If
		If gblnTender_TAX = True Then
            ' Each A row is left-joined to the URTZT row with the same KAISYA, S_DATE, TENPO,
            ' REGNO, KUBN and DENP whose DKUBN is 0, under alias B. A rows with no such match keep
            ' null B columns.
            mstrSQL_From = mstrSQL_From & " LEFT JOIN URTZT B ON ( "
            mstrSQL_From = mstrSQL_From & "      A.KAISYA = B.KAISYA AND A.S_DATE = B.S_DATE AND A.TENPO = B.TENPO "
            mstrSQL_From = mstrSQL_From & "  AND A.REGNO = B.REGNO AND A.KUBN = B.KUBN AND A.DENP = B.DENP AND 0 = B.DKUBN ) "
		End If
		mstrSQL_Group = ""
		Call subTable_Chk_Clear()
		Call subURTZT00_基本()
		Call subURTZT01_Item(int取得)
		Call subURTZT00_Where()

		' The joined FROM sits between the items and the WHERE. Any join added by the steps above
		' is already in mstrSQL_From at this point.
		mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_Where & mstrSQL_Group
	End Sub
End Class
