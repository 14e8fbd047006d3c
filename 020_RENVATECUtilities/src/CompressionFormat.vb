''' <summary>
''' Indicates the type of compression format to be used.
''' </summary>
Public Enum CompressionFormat
	''' <summary>
	''' Utilizes XCEED's default compression format.
	''' </summary>
	[Standard] = 0

	''' <summary>
	''' The compression technique utilized by GZip.
	''' </summary>
	[GZip] = 1

	''' <summary>
	''' The compression technique utilized by ZLib.
	''' </summary>
	[ZLib] = 2

	''' <summary>
	''' Named by callers; like Standard, each is handled by XCEED's default compression format.
	''' </summary>
	[Xceed] = 3
	[Custom] = 4
	[Compression] = 5
	[Zip] = 6
	[None] = 7
	[NorthropKingCompression] = 8
End Enum
