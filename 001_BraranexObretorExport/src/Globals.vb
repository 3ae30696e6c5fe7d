''' <summary>
''' Holds database file names and numbered export and load kinds shared across the program.
''' </summary>
Public Class Globals

	''' <summary>
	''' CompactDatabase places this file beside the source database and deletes any existing copy
	''' first.
	''' </summary>
	Public Const TEMP_DB_NAME As String = "TMP1.mdb"
	Public Const BIG_DB_NAME As String = "BIG1.mdb"
	Public Const PRA_DB_NAME As String = "PRA1.mdb"
	Public Const ESP_DB_NAME As String = "ESP1.mdb"
	Public Const TOP_DB_NAME As String = "TOP1.mdb"

	Public Enum exportType
		etyI = 1
		etyPRA = 2
		etyBIG = 3
		etyESP = 4
		etyTOP = 5
	End Enum

	Public Enum loadType
		ltyI = 1
		ltyS = 2
	End Enum

End Class
