' Declares shared record types for report layout and export: page descriptions, export settings, a
' schedule entry, projection figures and a three-level item tree. In that tree ItemCollection
' holds ItemGroup arrays, each group holds ItemSection arrays, and each section holds NamedPair
' entries. Each level's Resize replaces its array, so resizing a parent after its children are
' filled drops them; the tree is built top down. Option Strict Off lets these fields take implicit
' narrowing conversions.
Option Strict Off

Module ReportModule
	
	Public Structure TextBlock
		Dim Items() As String
	End Structure
	
	Public Structure ReportPage
		Dim PageNumber As Integer
		Dim ScriptText As String
		Dim Columns As Integer
		Dim Logo As Bitmap
		Dim Thumbnail As Bitmap
		Dim Footer As String
		Dim Subtitle As String
		Dim Name As String
		Dim Author As String
		Dim Source As String
		Dim Width As Integer
		Dim Height As Integer
		Dim Format As ChartFormat.Style
		Dim Legend As String
		Dim Alignment As Integer
		Dim Title As String
		''' <summary>1 when the procedure's panel is open.</summary>
		Dim Mode As Integer
		Dim State As Integer
		''' <summary>Nonzero for a procedure in use; 1 for one that is listed as active.</summary>
		Dim Status As Integer
	End Structure
	
	Public Structure MatrixData
		Dim Rows As Integer
		Dim Columns As Integer
		Dim Cells(,) As Double 'data Matrix
	End Structure
	
	Public Structure ExportOptions
		Dim FileName As String
		Dim Scale As Double
		Dim Compressed As Boolean
		Dim Status As StatusCode
		Dim Header As String
		Dim Footer As String
		Dim Prefix As String
		Dim Suffix As String
		Dim Culture As String
		Dim Encoding As String
		Dim Quality As Integer
		Dim Dpi As Integer
		Dim Opacity As Double
		Dim Tolerance As Double
		Dim Padding As Integer
		Dim Visible As Boolean
	End Structure
	
	Public Structure ItemCollection
		Dim Capacity As Integer
		Dim Groups() As ItemGroup
		
		''' <summary>
		''' ReDim without Preserve allocates size + 1 groups (indexes 0 to size) and drops any
		''' existing ones, e.g. Resize(3) gives four empty groups while Capacity holds 3.
		''' </summary>
		Public Sub Resize(ByVal size As Integer)
			Capacity = size
			ReDim Groups(size)
		End Sub
	End Structure
	
	Public Structure ItemGroup
		Dim Anchor As PASS_15.Enums._OutLineTop
		Dim Name As String
		Dim Caption As String
		Dim Level As Integer
		Dim Sections() As ItemSection
		
		''' <summary>
		''' Same pattern as ItemCollection.Resize; because ItemGroup is a structure, a call on a
		''' copy, such as one returned from a property, leaves the stored group untouched.
		''' </summary>
		Public Sub Resize(ByVal size As Integer)
			Level = size
			ReDim Sections(size)
		End Sub
	End Structure
	
	Public Structure ItemSection
		Dim Name As String
		Dim Label As String
		Dim Position As Integer
		Dim Entries() As NamedPair
		
		Public Sub Resize(ByVal size As Integer)
			Position = size
			ReDim Entries(size)
		End Sub
	End Structure
	
	Public Structure ScheduleEntry
		Dim Hour As Integer
		Dim Minute As Integer
		Dim Duration As Integer
		Dim Days() As Integer
		Dim Note As String
	End Structure
	
	Public Structure NamedPair
		Dim Name As String
		Dim Title As String
	End Structure
	
	Public Structure ProjectionMetrics
		Dim Revenue As Double
		Dim Index As Integer
		Dim Expenses As Double
		Dim Profit As Double
		Dim Forecast As Double
		Dim Growth As Double
	End Structure
	
	Public Enum Toggle
		Off = 0
		[On] = 1
	End Enum
	
	''' <summary>
	''' Values are neither contiguous nor ordered, and several are negative, so compare against
	''' named members rather than numeric ranges.
	''' </summary>
	Public Enum StatusCode
		Ready = 1
		Queued = 8
		Running = 10
		Paused = -98
		Completed = 11
		Cancelled = -97
		Failed = 9
		Skipped = -99
		None = 0
		Pending = 4
		Retrying = 5
		Timeout = -100
		Rejected = -101
		Aborted = -102
		Unknown = -103
		Waiting = 2
	End Enum
	
End Module
