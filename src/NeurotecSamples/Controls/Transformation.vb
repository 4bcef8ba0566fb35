' Lists transformation kinds: None is 0, then Move, Size and Rotate take 1, 2 and 3.
Namespace Controls
	Public Enum Transformation
		None = 0
		Move
		[Size]
		Rotate
	End Enum
End Namespace
