''' <summary>
''' Callback signatures for handing on a captured camera frame and for signalling that the camera
''' has stopped.
''' </summary>
Public Delegate Sub CameraFrameCaptured(image As Neurotec.Images.NImage)

Public Delegate Sub CameraStopped()
