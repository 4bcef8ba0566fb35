' Builds one SEModel from shapes the user marks across a series of images, then stores it in the
' database. Each image has its own selection list, created on first use. Moving to another image,
' or closing, commits the current image's selections into the model. When a list is empty and not
' marked invalid, the image is recognized against the model learned so far, and the detections
' become proposed selections. Closing asks whether to save, then loops until the user enters an
' identifier not already in the database.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Neurotec.Images
Imports Neurotec.Samples.Controls
Imports Neurotec.Samples.Forms
Imports Neurotec.Samples.Source
Imports Neurotec.SentiSight

Namespace Tasks
	Public Class LearnTask
		Inherits Task

		Private ReadOnly _engine As SEEngine
		Private ReadOnly _database As Database
		Private ReadOnly _objectSelArray As List(Of ObjectSelections)
		Private ReadOnly _imageCount As Integer
		Private _model As SEModel
		Private _image As NImage
		Private _imageIndex As Integer

		Public Sub New(engine As SEEngine, imageCount As Integer, database As Database)
			_engine = engine
			_database = database
			' -1 means no image has been set: OnClose then closes at once, while ObjectSelections
			' and the frame methods would index out of range.
			_imageIndex = -1
			_imageCount = imageCount

			' Filled with Nothing so every image index is valid before its list is created lazily.
			_objectSelArray = New List(Of ObjectSelections)(imageCount)
			For i As Integer = 0 To imageCount - 1
				_objectSelArray.Add(Nothing)
			Next

			_model = engine.CreateModel()
		End Sub

		Public ReadOnly Property Model() As SEModel
			Get
				Return _model
			End Get
		End Property

		Public Overrides ReadOnly Property Count() As Integer
			Get
				Return _imageCount
			End Get
		End Property

		Public Overrides Function OnClose(window As IWin32Window, canCancel As Boolean, <System.Runtime.InteropServices.Out()> ByRef quality As String) As Boolean
			quality = Nothing
			If _imageIndex = -1 Then
				Return True
			End If
			' Committing first lets the IsEmpty check below see shapes marked on the current
			' image.
			If _objectSelArray(_imageIndex) IsNot Nothing AndAlso _image IsNot Nothing Then
				_objectSelArray(_imageIndex).Commit(_engine, _model, _image, quality)
			End If
			' Without cancel, an empty model blocks closing; with cancel, it closes with nothing
			' saved. When cancel is allowed and the model has shapes, Cancel keeps the task open,
			' No closes without saving, and Yes goes on to naming; without cancel, it goes
			' straight to naming.
			If _model.IsEmpty Then
				If Not canCancel Then
					MessageBox.Show(window, "Model is empty. Please add at least one shape to model.")
					Return False
				Else
					Return True
				End If
			Else
				If canCancel Then
					Dim result As DialogResult = MessageBox.Show("Do you want to save the model?", "Model close", MessageBoxButtons.YesNoCancel)
					If result = DialogResult.Cancel Then
						Return False
					End If
					If result = DialogResult.No Then
						Return True
					End If
				End If
				Dim textEntry As TextEntryForm
				Dim contains As Boolean
				Dim modelId As String
				While True
					textEntry = New TextEntryForm("Enter identifier for the model:", "Enter ID", "New ID")
					' Dismissing the identifier dialog keeps the task open instead of discarding
					' the model.
					If textEntry.ShowDialog(window) <> DialogResult.OK Then
						Return False
					End If
					modelId = textEntry.Value
					If String.IsNullOrEmpty(modelId) Then
						MessageBox.Show("Empty identifier is not allowed.")
					Else
						contains = False
						' Linear scan over the database records; an equal TemplateId rejects the
						' name, and the dialog is shown again.
						For i As Integer = 0 To _database.Count - 1
							If _database.GetRecord(i).TemplateId = modelId Then
								contains = True
								Exit For
							End If
						Next
						If Not contains Then
							Exit While
						Else
							MessageBox.Show("Model with such identifier already exist. Please enter a different one.")
						End If
					End If
				End While
				If _imageIndex >= 0 AndAlso _objectSelArray(_imageIndex) IsNot Nothing AndAlso _image IsNot Nothing Then
					_objectSelArray(_imageIndex).Commit(_engine, _model, _image, quality)
				End If
				Dim template As Byte() = _model.Save().ToArray()
				_database.Append(modelId, template)
				Return True
			End If
		End Function

		Public Overrides Sub SetCurrentImage(imageIndex As Integer, image As NImage, <System.Runtime.InteropServices.Out()> ByRef quality As String)
			quality = Nothing
			' The previous image's selections are committed into the model while the image they
			' were marked on is still held, because Commit is given that image.
			If _imageIndex >= 0 AndAlso _objectSelArray(_imageIndex) IsNot Nothing AndAlso _image IsNot Nothing Then
				_objectSelArray(_imageIndex).Commit(_engine, _model, _image, quality)
			End If
			If _image IsNot Nothing Then
				_image.Dispose()
				_image = Nothing
			End If
			If image IsNot Nothing Then
				' The task keeps its own clone and disposes it when replaced; passing Nothing
				' leaves no image, so later commits for this index are skipped.
				_image = TryCast(image.Clone(), NImage)
			End If
			_imageIndex = imageIndex
		End Sub

		Public Overrides ReadOnly Property ObjectSelections() As ObjectSelections
			Get
				' A list is created and auto-filled when it is absent, or when it is empty and not
				' marked invalid. ClearFrame sets IsInvalid, so a deliberately emptied frame is
				' not refilled on the next read.
				If _objectSelArray(_imageIndex) Is Nothing OrElse (Not _objectSelArray(_imageIndex).IsInvalid AndAlso _objectSelArray(_imageIndex).Count = 0) Then
					If _objectSelArray(_imageIndex) Is Nothing Then
						_objectSelArray(_imageIndex) = New ObjectSelections()
					End If
					LearnObjectSelections(_objectSelArray(_imageIndex))
					_objectSelArray(_imageIndex).ActivateFirstSelection()
				End If
				Return _objectSelArray(_imageIndex)
			End Get
		End Property

		' Clear image and keep marked as invalid to prevent automatic learning.
		Public Overrides Sub ClearFrame()
			ClearFrame(True)
		End Sub

		Public Overrides Sub ReloadFrame()
			If _objectSelArray(_imageIndex) IsNot Nothing Then
				ClearFrame(False)
				LearnObjectSelections(_objectSelArray(_imageIndex))
				_objectSelArray(_imageIndex).ActivateFirstSelection()
			End If
		End Sub

		''' <summary>
		''' The loop body runs at least once, even on an empty list, and repeats until no selection
		''' is active after a delete.
		''' </summary>
		Private Overloads Sub ClearFrame(markAsInvalid As Boolean)
			If _objectSelArray(_imageIndex) IsNot Nothing Then
				Do
					_objectSelArray(_imageIndex).ActivateFirstSelection()
					_objectSelArray(_imageIndex).DeleteActiveSelection(_engine, _model, _engine)
				Loop While _objectSelArray(_imageIndex).Active IsNot Nothing
				_objectSelArray(_imageIndex).IsInvalid = markAsInvalid
			End If
		End Sub

		Private Sub LearnObjectSelections(objectSelections As ObjectSelections)
			' Nothing is proposed while the model has no content or when recognition fails; each
			' detection's shape is cloned so the selection holds its own copy.
			If _model.IsEmpty Then
				Return
			End If
			If Not _engine.Recognition.Recognize(_image) Then
				Return
			End If
			Dim detectedCount As Integer = _engine.Recognition.RecognitionDetails.Count
			For i As Integer = 0 To detectedCount - 1
				Dim r As SERecognitionDetails = _engine.Recognition.RecognitionDetails(i)
				objectSelections.Add(New ObjectSelection(0, 0, CType(r.Shape.Clone(), SEShape), True))
			Next
		End Sub

		Public Overrides Sub Dispose()
			If _engine.Recognition.GetModelIds().Length > 0 Then
				_engine.Recognition.RemoveModel(_engine)
			End If

			For i As Integer = 0 To _imageCount - 1
				If _objectSelArray(i) Is Nothing Then
					Continue For
				End If
				_objectSelArray(i).Clear()
				_objectSelArray(i) = Nothing
			Next
		End Sub

	End Class
End Namespace
