Friend Class clsStratifyBand
	Private SampleRecs() As Integer
	Public vLow As Object 'the lower limit
	Public vHigh As Object 'upper limit
	Public vTotal As Object 'the total for the band
	Public vCount As Integer 'the number of records in the band
	Public vSampleSize As Integer 'the number of records to sample in the band
	Public vSampleCount As Integer 'the count of sample records currently got for the band
	Public Stats As clsStats 'the stats

	Public Sub GenerateSampleRecordNos()
		Dim iMax As Integer
		Dim iMin As Integer
		Dim dRnd As Double
		Dim iRec As Integer
		Dim intCount As Integer
		Dim iRecCount As Integer
		Dim bDoubleUp As Boolean

		'redim sample array
		ReDim SampleRecs(vSampleSize)

		'set min and max values
		iMin = 1
		' Rnd is below 1, so iRec runs 1 to vCount; vCount 50 gives 1..50.
		iMax = vCount

		' vSampleSize must not exceed vCount, or the retry never finds an unused number and never
		' ends.
		For iRecCount = 1 To vSampleSize
Gen_Rnd:
			'generate random record number
			iRec = CInt(Int((iMax - iMin + 1) * Rnd() + iMin))

			'make sure that generated iRec does not equal any previously chosen record
			bDoubleUp = False
			' The current slot still holds 0 from the ReDim and iRec is at least 1, so it never
			' matches.
			For intCount = 1 To iRecCount
				If SampleRecs(intCount) = iRec Then
					bDoubleUp = True
					Exit For
				End If
			Next intCount
			If Not bDoubleUp Then
				'it is ok
			Else
				'it is already in the array so we need to generate another number
				'i.e. we are trying to sample the band without replacement
				GoTo Gen_Rnd
			End If
			SampleRecs(iRecCount) = iRec
		Next iRecCount
	End Sub
	''' <summary>
	''' Sampled positions are 1 to vSampleSize; slot 0 stays unfilled.
	''' </summary>
	Public Default Property vSampleRecs(ByVal i As Integer) As Integer
		Get
			vSampleRecs = SampleRecs(i)
		End Get
		Set(ByVal Value As Integer)
			SampleRecs(i) = Value
		End Set
	End Property
End Class
