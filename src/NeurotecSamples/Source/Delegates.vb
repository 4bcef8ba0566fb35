' Declares callback signatures for a captured image, a loader that stopped capturing, a changed
' database and an index whose check state toggled.
Imports System

Namespace Source
	Public Delegate Sub ImageCaptured(image As Images.NImage)

	Public Delegate Sub StoppedCapturing(loader As ImageLoader)

	Public Delegate Sub DatabaseChanged(d As Database)

	Public Delegate Sub DatabaseCheckedChange(index As Integer, [check] As Boolean)

End Namespace
