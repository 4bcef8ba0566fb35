' Holds the wizard settings as public fields, with no logic of its own. LearnHolder and LearnModel
' read UseTimerCountdown and the matching seconds or frame limit to decide when to move to the
' next page.
Imports Neurotec.SentiSight

Public Class Options
	Public UseTracking As Boolean
	Public UseEnhancedMask As Boolean
	Public UseAdaptiveSeparation As Boolean

	''' <summary>
	''' When true, the learning pages count one-second timer ticks against the Seconds limits; when
	''' false, they count new-stage frames against the Frames limits.
	''' </summary>
	Public UseTimerCountdown As Boolean
	Public SecondsToLearnHolder As Integer
	Public SecondsToLearnModel As Integer

	Public FramesToLearnHolder As Integer
	Public FramesToLearnModel As Integer

	Public SimilarityThreshold As Double
	Public LowSpeedMode As Boolean

	Public LearningFeatureType As SEFeatureType
	Public LearningShapeScalingLevel As Integer
	Public LearningImageRescaleFactor As Double
	Public LearningUseColorInformation As Boolean

	Public RecognitionFeatureType As SEFeatureType
	Public RecognitionShapeScalingLevel As Integer
	Public RecognitionImageRescaleFactor As Double
	Public RecognitationUseColorInformation As Boolean

	Public TrackingRecognitionPeriod As Integer

	Public ThreadCount As Integer
End Class
