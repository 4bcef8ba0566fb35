Imports Neurotec.SentiSight
Imports Neurotec.Images

Namespace Controls
	''' <summary>
	''' Selections for one image, with the active selection and an invalid flag.
	''' </summary>
	Public Class ObjectSelections
		Inherits List(Of ObjectSelection)
		Private _active As ObjectSelection = Nothing
		Private _markedAsInvalid As Boolean = False

		Public Property Active() As ObjectSelection
			Get
				Return _active
			End Get
			Set
				_active = Value
			End Set
		End Property

		Public Property IsInvalid() As Boolean
			Get
				Return _markedAsInvalid
			End Get
			Set
				_markedAsInvalid = Value
			End Set
		End Property

		''' <summary>
		''' Brings pending edits into the model: removes old regions, adds new shapes in one call,
		''' then generalizes and registers the model. quality stays Nothing when nothing is added.
		''' </summary>
		Public Sub Commit(engine As SEEngine, model As SEModel, image As NImage, <System.Runtime.InteropServices.Out()> ByRef quality As String)
			quality = Nothing
			' Any registered model is dropped before editing. It is registered again only if the
			' model ends up non-empty.
			If engine.Recognition.GetModelIds().Length > 0 Then
				engine.Recognition.RemoveModel(engine)
			End If

			' remove from model
			For Each sel In Me
				Dim id As UInteger
				If sel.CheckRemoveFromModel(id) Then
					engine.Learning.RemoveFromModel(model, id)
				End If
			Next

			' Fill all the arrays required for the AddToModel engine methods
			Dim shapes = New List(Of SEShape)()
			Dim masks = New List(Of NImage)()
			Dim objectSelections = New List(Of ObjectSelection)()
			For Each sel In Me
				Dim shape As SEShape = Nothing
				Dim mask As NImage = Nothing
				If sel.CheckAddToModel(shape, mask) Then
					shapes.Add(shape)
					masks.Add(mask)
					objectSelections.Add(sel)
				End If
			Next

			' Add to the model depending on SEShape
			Dim res As SEStatus() = Nothing
			Dim regionIds As UInteger() = Nothing
			If shapes.Count > 0 Then
				' res, regionIds and objectSelections are read with the same index, one entry per
				' added shape.
				res = engine.Learning.AddToModel(model, image, masks.ToArray(), shapes.ToArray(), regionIds)
				quality = [String].Empty
				' quality joins the model quality for each OK region, or the status name
				' otherwise, separated by ", ".
				For i As Integer = 0 To res.Length - 1
					If res(i) = SEStatus.[OK] Then
						quality += model.GetQuality(regionIds(i)).ToString()
					Else
						quality += res(i).ToString()
					End If
					If i <> res.Length - 1 Then
						quality += ", "
					End If
				Next
			End If

			If Not model.IsEmpty Then
				' Generalize the model
				If Not model.IsGeneralized Then
					Dim status As SEStatus = engine.Learning.GeneralizeModel(model)
					If status <> SEStatus.[OK] Then
						' A throw here leaves the new region ids unassigned and the rejected
						' selections in the list, while their pending-add flags are already
						' cleared.
						Throw New Exception([String].Format("Generalization failed. Status: {0}", status))
					End If
				End If
				' Add the model to the recognition algorithm
				Dim addModelStatus As SEStatus = engine.Recognition.AddModel(model, engine)
				If addModelStatus <> SEStatus.[OK] Then
					Throw New Exception([String].Format("Failed to add model to recognition. Status: {0}", addModelStatus))
				End If
			End If

			' Clean unnecessary regions if needed
			Dim removeSelections = New List(Of ObjectSelection)()
			If res IsNot Nothing Then
				For i As Integer = 0 To res.Length - 1
					If res(i) = SEStatus.[OK] Then
						' Accepted shapes take their model region id, so later removals target
						' them. Rejected shapes are dropped from the list.
						objectSelections(i).Id = regionIds(i)
					Else
						removeSelections.Add(objectSelections(i))
					End If
				Next
			End If
			For Each sel In removeSelections
				Remove(sel)
			Next
		End Sub

		''' <summary>
		''' Activates the first selection, or Nothing when the list is empty.
		''' </summary>
		Public Sub ActivateFirstSelection()
			If Count > 0 Then
				_active = Me(0)
			Else
				_active = Nothing
			End If
		End Sub

		''' <summary>
		''' A committed selection is taken out of the model, which is then generalized if needed and
		''' registered again under modelId if regions remain. An uncommitted one is only dropped from the list.
		''' Afterwards the first selection becomes active.
		''' </summary>
		Public Sub DeleteActiveSelection(engine As SEEngine, model As SEModel, modelId As Object)
			If _active IsNot Nothing Then
				If _active.IsCommited Then
					engine.Recognition.RemoveModel(modelId)
					engine.Learning.RemoveFromModel(model, _active.Id)
					' Without regions left the model is neither generalized nor registered.
					If model.IsEmpty Then
						Remove(_active)
						ActivateFirstSelection()
						Return
					End If
					Dim status As SEStatus = SEStatus.ModelIsNotGeneralized
					If Not model.IsGeneralized Then
						status = engine.Learning.GeneralizeModel(model)
						If status <> SEStatus.[OK] Then
							Throw New Exception([String].Format("Failed to generalize model. Reason: {0}", status))
						End If
					End If
					status = engine.Recognition.AddModel(model, modelId)
					If status <> SEStatus.[OK] Then
						Throw New Exception([String].Format("Failed to add model to recognition. Reason: {0}", status))
					End If
				End If

				Remove(_active)
			End If
			ActivateFirstSelection()
		End Sub
	End Class
End Namespace
