' Recognizes objects in a series of images against models loaded from every database record. Each
' record becomes an SEModel kept for the task's lifetime, but only checked records are registered
' with the engine's recognition. Toggling a check adds or removes that model by its identifier.
' Every read of ObjectSelections recognizes the current image again and rebuilds its selection
' list, with one label per detection.
Imports System.Collections.Generic
Imports Neurotec.Images
Imports Neurotec.Samples.Controls
Imports Neurotec.Samples.Source
Imports Neurotec.SentiSight

Namespace Tasks
	Public Class RecognizeTask
		Inherits Task

		Private ReadOnly _engine As SEEngine
		Private ReadOnly _imageCount As Integer
		Private ReadOnly _modelCount As Integer
		Private ReadOnly _objectSelArray As List(Of ObjectSelections)
		Private ReadOnly _models As List(Of SEModel)
		Private ReadOnly _ids As List(Of String)
		Private _imageIndex As Integer
		Private _image As NImage

		Public Sub New(engine As SEEngine, imageCount As Integer, database As Database)
			_objectSelArray = New List(Of ObjectSelections)(imageCount)
			_models = New List(Of SEModel)(database.Count)
			_ids = New List(Of String)(database.Count)
			_modelCount = database.Count
			_imageIndex = -1
			_imageCount = imageCount
			_engine = engine

			For i As Integer = 0 To imageCount - 1
				_objectSelArray.Add(New ObjectSelections())
			Next

			' Models and identifiers are stored in record order, so an index from OnCheckedChanged
			' addresses both lists; the first failing AddModel aborts construction, with its
			' status in the message.
			For i As Integer = 0 To database.Count - 1
				Dim template As SEModel = engine.CreateModel()
				Dim record As Record = database.GetRecord(i)
				template.Load(record.Template)
				_models.Add(template)
				_ids.Add(record.TemplateId)

				' Unchecked records are still loaded, so a later check can register them without
				' reading the database again.
				If record.Checked Then
					Dim status = engine.Recognition.AddModel(template, record.TemplateId)
					If status <> SEStatus.Ok Then
						Throw New Exception(String.Format("Failed to add model to recognition. Reason: {0}", status))
					End If
				End If
			Next
		End Sub

		Public Overrides Sub OnCheckedChanged(index As Integer, [check] As Boolean)
			If [check] Then
				Dim status = _engine.Recognition.AddModel(_models(index), _ids(index))
				If status <> SEStatus.Ok Then
					Throw New Exception(String.Format("Failed to add model to recognition. Reason: {0}", status))
				End If
			Else
				_engine.Recognition.RemoveModel(_ids(index))
			End If
		End Sub

		Public Overrides ReadOnly Property Count() As Integer
			Get
				Return _imageCount
			End Get
		End Property

		Public Overrides Sub SetCurrentImage(imageIndex As Integer, image As NImage, <System.Runtime.InteropServices.Out()> ByRef qualityString As String)
			qualityString = Nothing
			_imageIndex = imageIndex
			If _image IsNot Nothing Then
				_image.Dispose()
			End If
			' image must not be Nothing, because it is cloned unconditionally.
			_image = TryCast(image.Clone(), NImage)
		End Sub

		Public Overrides Sub ClearObjectSelections()
			For Each objSel As ObjectSelections In _objectSelArray
				objSel.Clear()
			Next
		End Sub

		Public Overrides ReadOnly Property ObjectSelections() As ObjectSelections
			Get
				' Not cached: each read discards the previous list and runs a full recognition;
				' with no registered models, an empty list is returned.
				If _objectSelArray(_imageIndex) IsNot Nothing Then
					_objectSelArray(_imageIndex).Clear()
					_objectSelArray(_imageIndex) = Nothing
				End If
				_objectSelArray(_imageIndex) = New ObjectSelections()

				Dim modelsAddedCount As Integer = _engine.Recognition.GetModelIds().Length
				If modelsAddedCount > 0 Then
					If _engine.Recognition.Recognize(_image) Then
						Dim rdc As SEEngine.SERecognition.RecognitionDetailsCollection = _engine.Recognition.RecognitionDetails
						For i As Integer = 0 To rdc.Count - 1
							Dim recognitionDetails As SERecognitionDetails = rdc(i)
							Dim objSel As ObjectSelection = New ObjectSelection(0, recognitionDetails.Score, DirectCast(recognitionDetails.Shape.Clone(), SEShape), False)
							' Example: ModelId cup with score 57.8 is labeled cup (57) because Fix
							' truncates, while a tracked detection is labeled cup (Tracked); IIf
							' formats both strings before choosing one.
							Dim details As String = CStr(IIf(Not recognitionDetails.IsTracked, String.Format("{0} ({1})", recognitionDetails.ModelId, CInt(Fix(recognitionDetails.Score))), String.Format("{0} (Tracked)", recognitionDetails.ModelId)))
							objSel.Details = details
							_objectSelArray(_imageIndex).Add(objSel)
						Next
					End If
				End If
				Return _objectSelArray(_imageIndex)
			End Get
		End Property

		Public Overrides Sub Dispose()
			' Every registered identifier is removed before the models are disposed; then the
			' per-image lists and the current image clone are released.
			For Each id As Object In _engine.Recognition.GetModelIds()
				_engine.Recognition.RemoveModel(id)
			Next
			For i As Integer = 0 To _modelCount - 1
				_models(i).Dispose()
			Next
			For i As Integer = 0 To _imageCount - 1
				If _objectSelArray(i) IsNot Nothing Then
					_objectSelArray(i).Clear()
					_objectSelArray(i) = Nothing
				End If
			Next
			If _image IsNot Nothing Then
				_image.Dispose()
			End If
		End Sub

	End Class
End Namespace
