' Gathers staging inputs from the abstract's form fields into TNM7_DataCard and decides whether
' clinical or pathological TNM staging may run. The two Calculate handlers clear their stage
' result field, check for missing values, let the user either jump to a field or go on, and then
' call CallTNMStaging with a force flag. PopulateRequiredDataItem fills the card for the items the
' current schema requires, and IsMandatoryValueMissing checks the key items that must be present.
' focusField is passed ByRef through these routines so that the first missing item found keeps the
' focus, and the shared TNM7_DataCard is filled before the schema is looked up from it.
#Region "****TNM Data Fields & Schema Descripton Construction"

Imports System.Text
Imports AbstractPlus.Entities.BusinessEntity
Imports AbstractPlus.Entities
Imports AbstractPlus.TNM9
Imports AbstractPlus.Logger

Partial Module TNM7_Method

	''' <summary>
	''' ****TNM Data Fields Construction for TNM7_DataCard
	''' 214591: Populate Missing Fields
	''' </summary>
	''' <param name="focusField"></param>
	''' <param name="msgString"></param>
	''' <param name="TNMType"></param>
	''' <remarks></remarks>
	Sub PopulateRequiredDataItem(ByRef focusField As Integer, ByRef msgString As String, ByVal TNMType As String)


		' Collects one newline-prefixed line per required item plus a line for each blank T, N, M
		' or stage group value, and becomes msgString at the end.
		Dim strbld As New System.Text.StringBuilder
		Dim schemaId As Integer = 0
		Dim dtMissingDataElements As New DataTable
		' Starts as -1 cast to the enum and goes to GetSchemaNumber with schemaId; schemaId is
		' read only after that call, so the required-item list depends on what the call leaves in
		' it.
		Dim parentNaaccrId As TNM_Staging.DataElement = CType(-1, TNM_Staging.DataElement)

		Try

			' The columns are untyped, so item numbers are compared below as text; the numeric
			' Case values match only while dr(0) holds plain numeric text such as "440".
			dtMissingDataElements.Columns.Add("NAACCRItemNumber")
			dtMissingDataElements.Columns.Add("DataElementName")

			' Must run before GetSchemaNumber, because the schema is looked up from the card's
			' current contents.
			PopulateDataCard(TNMType)

			TNM7_StageObject.GetSchemaNumber(TNM7_DataCard, schemaId, parentNaaccrId)

			Dim tiLists As List(Of TNM_Staging.TableInfo) = TNM7_StageObject.GetRequiredDataItems(schemaId)

			For Each tiInfo As TNM_Staging.TableInfo In tiLists
				' Items 980 and 920 never reach the loop below, so they add no message line, never
				' take focus and are not copied onto the card here.
				If tiInfo.naaccrItemNumber <> 980 AndAlso tiInfo.naaccrItemNumber <> 920 Then
					dtMissingDataElements.Rows.Add(tiInfo.naaccrItemNumber, tiInfo.dataElement) 'skip the values we are retrieving from primary site
				End If
			Next

			' Each required row adds its element name to the message whether or not its value is
			' present; only blank T, N, M and stage group values add a second line.
			For Each dr As DataRow In dtMissingDataElements.Rows

				Dim naaccrref As String = dr(0).ToString
				Dim tmpFieldValue As String = ""

				Debug.WriteLine(dr(0).ToString)

				strbld.Append(vbCrLf & "" & dr(1).ToString)

				' For these four items a blank value takes the focus only if nothing has it yet;
				' otherwise the value, even a blank one, is written to the card. Example: with
				' focusField already 230 and grade blank, grade is set to "".
				Select Case naaccrref
					Case 440 '"Grade"
						tmpFieldValue = General.GetFieldValue(440)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 440
						Else
							TNM7_DataCard.grade = tmpFieldValue
						End If
					Case 230 '"Age at Diagnosis"
						tmpFieldValue = General.GetFieldValue(230)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 230
						Else
							TNM7_DataCard.age = tmpFieldValue
						End If
					Case 523 ' "Behavior Code"
						tmpFieldValue = General.GetFieldValue(523)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 523
						Else
							TNM7_DataCard.behavior = tmpFieldValue
						End If
					Case 220 '"Sex"
						tmpFieldValue = General.GetFieldValue(220)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 220
						Else
							TNM7_DataCard.sex = tmpFieldValue
						End If
				End Select

				' ToLower lets "Clinical" and "clinical" both match. Unlike the items above, a
				' blank value here always adds a message line and never overwrites the card, while
				' the focus is still taken only by the first blank.
				If TNMType.ToLower = "clinical" Then
					Select Case naaccrref
						Case 940 '"T Category7"
							tmpFieldValue = General.GetFieldValue(940)
							If tmpFieldValue.Trim.Length = 0 Then
								strbld.Append(vbCrLf & "TNM Clinical  T")
								If focusField = 0 Then
									focusField = 940
								End If
							Else
								TNM7_DataCard.clinical_T = tmpFieldValue
							End If
						Case 950 '"N Category7"
							tmpFieldValue = General.GetFieldValue(950)
							If tmpFieldValue.Trim.Length = 0 Then
								strbld.Append(vbCrLf & "TNM Clinical  N")
								If focusField = 0 Then
									focusField = 950
								End If
							Else
								TNM7_DataCard.clinical_N = tmpFieldValue
							End If
						Case 960 '"M Category7"
							tmpFieldValue = General.GetFieldValue(960)
							If tmpFieldValue.Trim.Length = 0 Then
								strbld.Append(vbCrLf & "TNM Clinical  M")
								If focusField = 0 Then
									focusField = 960
								End If
							Else
								TNM7_DataCard.clinical_M = tmpFieldValue
							End If
						Case 970 '"Clinical Stage Group7"
							tmpFieldValue = General.GetFieldValue(970)
							If tmpFieldValue.Trim.Length = 0 Then
								strbld.Append(vbCrLf & "TNM Clin Stage Group")
								If focusField = 0 Then
									focusField = 970
								End If
							Else
								TNM7_DataCard.clinical_stage = tmpFieldValue
							End If
					End Select
				End If
				' Same pattern as the clinical block, for the pathological T, N, M and stage group
				' items.
				If TNMType.ToLower = "pathological" Then
					Select Case naaccrref
						Case 880 '"pT Category7"
							tmpFieldValue = General.GetFieldValue(880)
							If tmpFieldValue.Trim.Length = 0 Then
								strbld.Append(vbCrLf & "TNM Pathological T")
								If focusField = 0 Then
									focusField = 880
								End If
							Else
								TNM7_DataCard.path_T = tmpFieldValue
							End If
						Case 890 '"pN Category7"
							tmpFieldValue = General.GetFieldValue(890)
							If tmpFieldValue.Trim.Length = 0 Then
								strbld.Append(vbCrLf & "TNM Pathological N")
								If focusField = 0 Then
									focusField = 890
								End If
							Else
								TNM7_DataCard.path_N = tmpFieldValue
							End If
						Case 900 '"pM Category7"
							tmpFieldValue = General.GetFieldValue(900)
							If tmpFieldValue.Trim.Length = 0 Then
								strbld.Append(vbCrLf & "TNM Pathological M")
								If focusField = 0 Then
									focusField = 900
								End If
							Else
								TNM7_DataCard.path_M = tmpFieldValue
							End If
						Case 910 ' "Pathological Stage Group7"
							tmpFieldValue = General.GetFieldValue(910)
							If tmpFieldValue.Trim.Length = 0 Then
								strbld.Append(vbCrLf & "TNM Path Stage Group")
								If focusField = 0 Then
									focusField = 910
								End If
							Else
								TNM7_DataCard.path_stage = tmpFieldValue
							End If
					End Select
				End If

				' A trimmed SSF value equal to this is not copied, so the card keeps whatever it
				' held before.
				Dim blankSSFValue As String = "988"

				' SSF1 to SSF6 use 2880 to 2930 while SSF7 to SSF25 use 2861 to 2879, so the
				' numbers do not follow the SSF order. A blank SSF with focus already taken is not
				' "988", so "" is written to the card.
				Select Case naaccrref
					Case 2880 '"SSF1"
						tmpFieldValue = General.GetFieldValue(2880)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2880
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf1 = tmpFieldValue
						End If
					Case 2890 '"SSF2"
						tmpFieldValue = General.GetFieldValue(2890)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2890
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf2 = tmpFieldValue
						End If
					Case 2900 '"SSF3"
						tmpFieldValue = General.GetFieldValue(2900)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2900
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf3 = tmpFieldValue
						End If
					Case 2910 '"SSF4"
						tmpFieldValue = General.GetFieldValue(2910)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2910
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf4 = tmpFieldValue
						End If
					Case 2920 '"SSF5"
						tmpFieldValue = General.GetFieldValue(2920)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2920
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf5 = tmpFieldValue
						End If
					Case 2930 '"SSF6"
						tmpFieldValue = General.GetFieldValue(2930)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2930
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf6 = tmpFieldValue
						End If
					Case 2861 '"SSF7"
						tmpFieldValue = General.GetFieldValue(2861)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2861
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf7 = tmpFieldValue
						End If
					Case 2862 '"SSF8"
						tmpFieldValue = General.GetFieldValue(2862)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2862
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf8 = tmpFieldValue
						End If
					Case 2863 '"SSF9"
						tmpFieldValue = General.GetFieldValue(2863)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2863
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf9 = tmpFieldValue
						End If
					Case 2864 '"SSF10"
						tmpFieldValue = General.GetFieldValue(2864)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2864
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf10 = tmpFieldValue
						End If
					Case 2865 '"SSF11"
						tmpFieldValue = General.GetFieldValue(2865)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2865
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf11 = tmpFieldValue
						End If
					Case 2866 '"SSF12"
						tmpFieldValue = General.GetFieldValue(2866)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2866
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf12 = tmpFieldValue
						End If
					Case 2867 '"SSF13"
						tmpFieldValue = General.GetFieldValue(2867)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2867
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf13 = tmpFieldValue
						End If
					Case 2868 '"SSF14"
						tmpFieldValue = General.GetFieldValue(2868)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2868
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf14 = tmpFieldValue
						End If
					Case 2869 '"SSF15"
						tmpFieldValue = General.GetFieldValue(2869)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2869
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf15 = tmpFieldValue
						End If
					Case 2870 '"SSF16"
						tmpFieldValue = General.GetFieldValue(2870)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2870
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf16 = tmpFieldValue
						End If
					Case 2871 '"SSF17"
						tmpFieldValue = General.GetFieldValue(2871)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2871
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf17 = tmpFieldValue
						End If
					Case 2872 '"SSF18"
						tmpFieldValue = General.GetFieldValue(2872)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2872
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf18 = tmpFieldValue
						End If
					Case 2873 '"SSF19"
						tmpFieldValue = General.GetFieldValue(2873)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2873
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf19 = tmpFieldValue
						End If
					Case 2874 '"SSF20"
						tmpFieldValue = General.GetFieldValue(2874)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2874
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf20 = tmpFieldValue
						End If
					Case 2875 '"SSF21"
						tmpFieldValue = General.GetFieldValue(2875)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2875
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf21 = tmpFieldValue
						End If
					Case 2876 '"SSF22"
						tmpFieldValue = General.GetFieldValue(2876)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2876
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf22 = tmpFieldValue
						End If
					Case 2877 '"SSF23"
						tmpFieldValue = General.GetFieldValue(2877)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2877
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf23 = tmpFieldValue
						End If
					Case 2878 '"SSF24"
						tmpFieldValue = General.GetFieldValue(2878)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2878
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf24 = tmpFieldValue
						End If
					Case 2879 ' "SSF25"
						tmpFieldValue = General.GetFieldValue(2879)
						If tmpFieldValue.Trim.Length = 0 AndAlso focusField = 0 Then
							focusField = 2879
						ElseIf tmpFieldValue.Trim <> blankSSFValue Then
							TNM7_DataCard.ssf25 = tmpFieldValue
						End If
				End Select
			Next
			' Set only when the loop finishes; on an exception msgString keeps its earlier value.
			msgString = strbld.ToString

		Catch ex As Exception
			' Logs under this name and rethrows, so the caller still receives the failure.
			Log.Write("\AbstractPlus\General.PopulateRequiredDataItem", ex.Message, True)
			Throw ex

		End Try

	End Sub

	''' <summary>
	''' 9: Perform TNM Staging without ICD-9 code
	''' Check for the following minimum elements to perform TNM Staging
	''' DOB, Gender and Race will not be added to the messages
	''' </summary>
	Public Function IsMandatoryValueMissing(ByVal TNMType As String, ByRef MissingFieldMsg As String, ByRef focusField As Integer, ByRef IsCriticalItemMissing As Boolean) As Boolean
		' Holds one line per missing item; its trimmed length decides both return points.
		Dim strbuilder As New System.Text.StringBuilder

		Try

			' Date of diagnosis (390), primary site (400) and histology (522) are checked first;
			' each blank one adds a line and takes the focus if none is set.
			If General.GetFieldValue(390).Trim.Length = 0 Then
				strbuilder.Append(vbCrLf & "Date of Diagnosis")
				If focusField = 0 Then focusField = 390
			End If
			If General.GetFieldValue(400).Trim.Length = 0 Then
				strbuilder.Append(vbCrLf & "Primary Site")
				If focusField = 0 Then focusField = 400
			End If
			'05/04/2012  TFS-2814
			If General.GetFieldValue(522).Trim.Length = 0 Then
				strbuilder.Append(vbCrLf & "Histologic Type ICD-0-3")
				If focusField = 0 Then focusField = 522
			End If

			' Any missing key item ends the check at once with IsCriticalItemMissing True, and T,
			' N and M are not examined. Example: only 400 blank and focusField 0 gives
			' "\r\nPrimary Site", focusField 400 and True.
			If strbuilder.ToString.Trim.Length > 0 Then
				MissingFieldMsg = strbuilder.ToString
				IsCriticalItemMissing = True
				Return True
			End If


			' Past this point the key items are all present, so any True result below is
			' non-critical.
			IsCriticalItemMissing = False

			If TNMType.ToLower = "clinical" Then
				' In a single-line If, every statement after Then, including the nested If after
				' the colon, runs only when the field is blank.
				If General.GetFieldValue(940).Trim.Length = 0 Then strbuilder.Append(vbCrLf & "TNM Clinical  T") : If focusField = 0 Then focusField = 940
				If General.GetFieldValue(950).Trim.Length = 0 Then strbuilder.Append(vbCrLf & "TNM Clinical  N") : If focusField = 0 Then focusField = 950
				If General.GetFieldValue(960).Trim.Length = 0 Then strbuilder.Append(vbCrLf & "TNM Clinical  M") : If focusField = 0 Then focusField = 960
			End If
			If TNMType.ToLower = "pathological" Then
				If General.GetFieldValue(880).Trim.Length = 0 Then strbuilder.Append(vbCrLf & "TNM Pathological T") : If focusField = 0 Then focusField = 880
				If General.GetFieldValue(890).Trim.Length = 0 Then strbuilder.Append(vbCrLf & "TNM Pathological N") : If focusField = 0 Then focusField = 890
				If General.GetFieldValue(900).Trim.Length = 0 Then strbuilder.Append(vbCrLf & "TNM Pathological M") : If focusField = 0 Then focusField = 900
			End If

			' Missing T, N or M items return True with IsCriticalItemMissing False and the message
			' listing only those items.
			If strbuilder.ToString.Trim.Length > 0 Then
				MissingFieldMsg = strbuilder.ToString
				Return True
			End If

			' With nothing missing, MissingFieldMsg and focusField keep their incoming values.
			Return False

		Catch ex As Exception
			Log.Write("\AbstractPlus\General.IsMandatoryValueMissing", ex.Message, True)
			Throw ex
		End Try

	End Function


	''' <summary>
	''' Has the event handler signature, and sender is also used to find the panel holding the
	''' fields.
	''' </summary>
	Public Sub CalculateCliTNMStaging(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim sMissingFields As String = String.Empty


		Dim focusField As Integer = 0
		Dim IsCriticalItemMissing As Boolean
		Dim SetForceFlag As Boolean

		Try
			' The new Panel is replaced at once; sender is Object, so parent.parent is late-bound
			' and must resolve to a Panel or the cast fails into the Catch.
			Dim pnlMain As Panel = New Panel
			pnlMain = sender.parent.parent

			' The control named "3650" is searched for recursively and cleared before any checks,
			' so an old result is gone even when staging is abandoned below.
			If pnlMain.Controls.Find("3650", True).Length > 0 Then
				pnlMain.Controls.Find("3650", True)(0).Text = ""
			End If

			' Only a critical miss stops staging here; missing T, N or M items fall through,
			' leaving focusField and sMissingFields as this check set them for the next one.
			If IsMandatoryValueMissing("Clinical", sMissingFields, focusField, IsCriticalItemMissing) AndAlso focusField > 0 Then
				If IsCriticalItemMissing = True Then
					MessageBox.Show("Value for Key data item(s) are missing." & vbCrLf & _
															"Please enter value for the following field(s)" & vbCrLf & _
															 vbCrLf & sMissingFields.ToString.Trim, "Missing required staging element(s)", _
															MessageBoxButtons.OK)

					' Moves the cursor to the first missing key item and skips staging entirely.
					Call Abstract.SetFocusCtl(focusField)
					Exit Sub
				End If
			End If


			''32153: Leave data in clinical and pathological stage fields when data is changed to cause a schema descriptor field to become unrecognized()

			If IsSchemaDescriptorValueMissing("Clinical", sMissingFields, focusField) = True Then

				' Yes moves the cursor to the reported field and skips staging; No clears the
				' focus and forces staging to go ahead.
				If MessageBox.Show(sMissingFields, "TNM Fields", MessageBoxButtons.YesNo) = DialogResult.Yes Then

					Call Abstract.SetFocusCtl(focusField)

					Exit Sub

				Else

					focusField = 0
					SetForceFlag = True

				End If
			End If

			' SetForceFlag is True only when the user answered No above; otherwise it keeps its
			' default False.
			CallTNMStaging("clinical", SetForceFlag)


		Catch ex As Exception
			' Logged and rethrown like the other routines here.
			Log.Write("Problem found in General.CalculateCliTNMStaging", ex.Message, True)
			Throw ex

		End Try

	End Sub

	''' <summary>
	''' Unlike the clinical handler, this runs no key-item check and finds its result field through
	''' the global panel rather than through sender.
	''' </summary>
	Public Sub CalculatePathTNMStaging(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim sMissingFields As String = String.Empty
		Dim focusField As Integer = 0
		Dim SetForceFlag As Boolean

		Try
			' The control named "3655" is searched for recursively and cleared before the check,
			' so an old result does not stay on screen if staging is skipped.
			If GlobalVariables.g_pnlMain.Controls.Find("3655", True).Length > 0 Then
				GlobalVariables.g_pnlMain.Controls.Find("3655", True)(0).Text = ""
			End If

			''32153: Leave data in clinical and pathological stage fields when data is changed to cause a schema descriptor field to become unrecognized()
			If IsSchemaDescriptorValueMissing("pathological", sMissingFields, focusField) = True Then
				' Yes here moves the cursor and skips staging.
				If MessageBox.Show(sMissingFields, "TNM Fields", MessageBoxButtons.YesNo) = DialogResult.Yes Then
					Call Abstract.SetFocusCtl(focusField)
					Exit Sub
				Else
					' Declining the jump clears the focus and sets the force flag used by the
					' staging call.
					focusField = 0
					SetForceFlag = True
				End If
			End If

			' Runs unforced unless the user chose No to the schema descriptor prompt.
			CallTNMStaging("pathological", SetForceFlag)

		Catch ex As Exception
			' Logs the message and rethrows to the caller.
			Log.Write("Problem found in General.CalculatePathTNMStaging", ex.Message, True)
			Throw ex

		End Try
	End Sub

End Module

#End Region
