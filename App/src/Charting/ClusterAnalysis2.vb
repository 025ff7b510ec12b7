Namespace Charting
Module ClusterAnalysis2

#Region "Dokument header "
	' Dokument vsebuje funkcije in sub-e za metodo particioniranja PAM
	' Podprogrami in funkcije v tem dokumentu:
	' ---- Sub ComputeSilhouette (rezultati iz metode)
	' ---- Sub PartitionAroundMedoids
#End Region

#Region "StatistikeZaPART "

	Public Sub ComputeSilhouette(ByRef info As ResultTypes.ClusterType, ByRef distances(,) As Double, _
									  ByRef groups() As ResultTypes.ClusterGroupType, _
									  ByRef sortRow(,) As Integer, ByRef sortCol(,) As Integer)

		' NAMEN: Sub izracuna statistike (povp. razdalja, silhuetna dolzina) za metodo particioniranja
		' VHOD: matrika razdalj, vektor klastrov za enote, matriki indeksov sortirane matrike razdalj
		' IZHOD: silhuetne dolzine, sestevek razdalj (zapolnjuje koncni obrazec metode)

		Const cGHUGE As Double = 1.0E+300
		Dim sumToCluster(info.NumClusters, info.NumRows) As Double
		Dim cluster As Integer
		Dim unit As Integer
		Dim other As Integer
		Dim row As Integer
		Dim col As Integer
		Dim avgOwn As Double
		Dim avgNearest As Double
		Dim minOther As Double
		Dim ownCluster As Integer

		Dim countInCluster(info.NumClusters, info.NumRows) As Integer


		'izpolnitev matrike razdalj od enot do klastrov
		unit = 1
		Do While unit <= info.NumRows
			'najprej sestejem vse razdalje od klastrov do enot
			other = 1
			Do While other <= info.NumRows
				' A unit is left out of its own count, so its own-cluster average covers only the
				' other members, and a one-member cluster ends with a count of 0.
				If unit <> other Then 'enota se ne steje v svoj lastni klaster
					cluster = groups(other).SelectedCluster 'stevilka klastra od enote other
					row = sortRow(unit, other) 'sortirana podatkovna matrika
					col = sortCol(unit, other) 'sortirana podatkovna matrika
					sumToCluster(cluster, unit) = sumToCluster(cluster, unit) + distances(row, col)
					countInCluster(cluster, unit) = countInCluster(cluster, unit) + 1
				End If
				other = other + 1
			Loop
			unit = unit + 1
		Loop

		'za vsako enoto izracunam njen prispevek k povprecni razdalji znotraj in med roji (tj. silhuetni dolzini)
		info.SumDistance = 0
		info.Sumsilhouette = 0

		unit = 1
		Do While unit <= info.NumRows
			ownCluster = groups(unit).SelectedCluster 'klaster kamor sodi enota
			' Only own-cluster distances are summed, so SumDistance becomes a within-cluster total
			' once it is halved.
			info.SumDistance = info.SumDistance + sumToCluster(ownCluster, unit)

			minOther = cGHUGE

			cluster = 1
			Do While cluster <= info.NumClusters

				If countInCluster(cluster, unit) > 0 Then
					' Averages are written over the sums in place, so the raw own-cluster sum must
					' be added to SumDistance above before this loop runs.
					sumToCluster(cluster, unit) = sumToCluster(cluster, unit) / countInCluster(cluster, unit) 'povprecna razdalja od tega klastra do te enote
				End If

				If cluster <> ownCluster Then 'v drugem klastru sem
					If sumToCluster(cluster, unit) < minOther Then
						minOther = sumToCluster(cluster, unit)
						groups(unit).SelectedCluster2 = cluster
					End If
				End If

				cluster = cluster + 1
			Loop

			If countInCluster(ownCluster, unit) = 0 Then 'to je edina enota v klastru
				groups(unit).silhumax = 0
				groups(unit).silhuavg = 0
				' NearestClusterNo receives the average distance to the nearest other cluster. The
				' cluster number itself goes to SelectedCluster2.
				groups(unit).NearestClusterNo = minOther
			Else
				avgOwn = sumToCluster(ownCluster, unit) 'povprecna razdalja enote od enot v tem klastru
				groups(unit).silhuavg = avgOwn
				avgNearest = minOther
				groups(unit).NearestClusterNo = avgNearest

				' This is (b - a) / max(a, b), which stays in -1..1. For example, a=2 and b=4 give
				' 0.5, while a=4 and b=2 give -0.5.
				If avgOwn < avgNearest Then
					groups(unit).silhumax = 1 - (avgOwn / avgNearest)
				ElseIf avgOwn > avgNearest Then
					groups(unit).silhumax = (avgNearest / avgOwn) - 1
				Else
					groups(unit).silhumax = 0
				End If
			End If


			info.Sumsilhouette = info.Sumsilhouette + groups(unit).silhumax

			unit = unit + 1
		Loop

		'popravki na koncu
		info.Sumsilhouette = info.Sumsilhouette / info.NumRows
		info.SumDistance = info.SumDistance / 2 'vsaka razdalja med dvema elementoma je steta dvakrat

	End Sub

#End Region

#Region "MetodaPAM "


	Public Sub PartitionAroundMedoids(ByRef info As ResultTypes.ClusterType, ByRef distances(,) As Double, _
												 ByRef groups() As ResultTypes.ClusterGroupType, _
												 ByRef sortRow(,) As Integer, ByRef sortCol(,) As Integer)

		Dim maxGain As Double
		Dim avgDistance As Double
		Dim row As Integer
		Dim col As Integer
		Dim row2 As Integer
		Dim col2 As Integer
		Dim diff As Double
		Dim dist As Double
		Dim swapCost As Double
		Dim bestSwapCost As Double
		Dim done As Integer
		Dim medoidNo As Integer
		Dim unit As Integer
		Dim candidate As Integer
		Dim medoid As Integer
		Dim cluster As Integer
		Dim swapIn As Integer
		Dim swapOut As Integer
		Dim bestCandidate As Integer
		Dim medoidCount As Integer
		Dim minDist As Double
		Dim replacement As Double
		Dim totalCost As Double

		Dim isMedoid(info.NumRows) As Integer
		Dim nearest(info.NumRows) As Double 'razdalja od enote do najblizjega jedra
		Dim secondNearest(info.NumRows) As Double 'razdalja od enote do drugega najblizjega jedra
		Dim gain(info.NumRows) As Double
		Dim medoids(info.NumClusters) As Integer

		'----------------------------------
		' 1. faza: Izbira jeder
		'----------------------------------

		unit = 1
		Do While unit <= info.NumRows
			isMedoid(unit) = 0
			' This start value is above any distance as long as MaxDistance bounds the matrix. The
			' first candidate then gains the full distance to every unit.
			nearest(unit) = (1.1 * info.MaxDistance) + 1
			unit = unit + 1
		Loop

		medoidCount = 0
		' The build phase adds one medoid per pass, choosing the unit that most lowers the sum of
		' nearest-medoid distances. It needs NumClusters <= NumRows.
		Do
			candidate = 1
			Do While candidate <= info.NumRows
				If candidate Mod 4 = 0 Then AppHelpers.Tick()

				If isMedoid(candidate) = 0 Then
					gain(candidate) = 0
					unit = 1
					Do While unit <= info.NumRows
						row = sortRow(candidate, unit)
						col = sortCol(candidate, unit)
						diff = nearest(unit) - distances(row, col)

						If diff > 0 Then
							gain(candidate) = gain(candidate) + diff
						End If
						unit = unit + 1
					Loop
				End If
				candidate = candidate + 1
			Loop

			maxGain = 0
			candidate = 1
			Do While candidate <= info.NumRows
				' The >= test with a start of 0 means some non-medoid is always chosen, even one
				' with zero gain. Ties go to the highest index.
				If isMedoid(candidate) = 0 AndAlso gain(candidate) >= maxGain Then
					maxGain = gain(candidate)
					bestCandidate = candidate
				End If
				candidate = candidate + 1
			Loop

			isMedoid(bestCandidate) = 1 'to je novo jedro
			medoidCount = medoidCount + 1

			unit = 1
			Do While unit <= info.NumRows
				row = sortRow(bestCandidate, unit)
				col = sortCol(bestCandidate, unit)
				If distances(row, col) < nearest(unit) Then
					nearest(unit) = distances(row, col)
				End If
				unit = unit + 1
			Loop

		Loop While medoidCount < info.NumClusters

		totalCost = 0
		For unit = 1 To info.NumRows : totalCost += nearest(unit) : Next
		avgDistance = totalCost / info.NumRows

		' With one cluster no swap can help, so every unit goes to cluster 1.
		If info.NumClusters = 1 Then
			For unit = 1 To info.NumRows : groups(unit).SelectedCluster = 1 : Next
			Exit Sub
		End If

		'---------------------------------------
		' 2. faza: zamenjave jeder (SWAP)
		'---------------------------------------

		Do
			' Nearest and second-nearest distances are rebuilt on each pass because the previous
			' swap changed the medoid set.
			unit = 1
			Do While unit <= info.NumRows
				nearest(unit) = (1.1 * info.MaxDistance) + 1
				secondNearest(unit) = (1.1 * info.MaxDistance) + 1

				If unit Mod 10 = 0 Then AppHelpers.Tick()

				medoid = 1
				Do While medoid <= info.NumRows
					If isMedoid(medoid) = 1 Then
						row = sortRow(medoid, unit)
						col = sortCol(medoid, unit)
						If distances(row, col) < nearest(unit) Then
							secondNearest(unit) = nearest(unit)
							nearest(unit) = distances(row, col)
						ElseIf distances(row, col) < secondNearest(unit) Then
							secondNearest(unit) = distances(row, col)
						End If
					End If
					medoid = medoid + 1
				Loop
				unit = unit + 1
			Loop

			' Only a swap with a negative cost is applied. Total cost therefore strictly falls on
			' each pass, which ends the loop.
			bestSwapCost = 1
			candidate = 1
			Do While candidate <= info.NumRows
				If candidate Mod 2 = 0 Then AppHelpers.Tick()
				If isMedoid(candidate) = 0 Then 'enota candidate ni jedro

					medoid = 1
					Do While medoid <= info.NumRows
						If isMedoid(medoid) = 1 Then
							swapCost = 0
							unit = 1
							Do While unit <= info.NumRows

								row = sortRow(medoid, unit)
								col = sortCol(medoid, unit)
								row2 = sortRow(candidate, unit)
								col2 = sortCol(candidate, unit)

								' If the outgoing medoid is this unit's nearest, the unit moves to
								' the closer of its second-nearest or the candidate. For example,
								' nearest 2, second 5 and candidate 3 add +1.
								If distances(row, col) = nearest(unit) Then
									replacement = secondNearest(unit)

									If distances(row2, col2) < replacement Then
										replacement = distances(row2, col2)
									End If

									swapCost = swapCost - nearest(unit) + replacement
								ElseIf distances(row2, col2) < nearest(unit) Then
									swapCost = swapCost - nearest(unit) + distances(row2, col2)
								End If

								unit = unit + 1
							Loop

							If swapCost < bestSwapCost Then
								bestSwapCost = swapCost
								swapIn = candidate
								swapOut = medoid
							End If

						End If
						medoid = medoid + 1
					Loop
				End If

				candidate = candidate + 1
			Loop

			If bestSwapCost >= 0 Then
				done = 1
			Else
				done = 0
				isMedoid(swapIn) = 1
				isMedoid(swapOut) = 0
				totalCost += bestSwapCost
			End If
		Loop While done = 0

		'---------------------------------------
		' 3. faza: dodelitev enot klastrom
		'---------------------------------------

		medoidNo = 0
		' Cluster numbers follow the ascending unit index of the medoids.
		unit = 1
		Do While unit <= info.NumRows
			If isMedoid(unit) = 1 Then
				medoidNo = medoidNo + 1
				medoids(medoidNo) = unit
			End If
			unit = unit + 1
		Loop

		unit = 1
		Do While unit <= info.NumRows
			If unit Mod 10 = 0 Then AppHelpers.Tick()

			' The first medoid always wins this test. Because the comparison is strict, ties keep
			' the lower cluster number.
			minDist = info.MaxDistance + 1
			cluster = 1
			Do While cluster <= info.NumClusters
				row = sortRow(unit, medoids(cluster))
				col = sortCol(unit, medoids(cluster))
				dist = distances(row, col)
				If dist < minDist Then
					groups(unit).SelectedCluster = cluster
					minDist = dist
				End If
				cluster = cluster + 1
			Loop
			unit = unit + 1
		Loop

	End Sub

#End Region

End Module
End Namespace
