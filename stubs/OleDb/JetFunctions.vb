' Replacement of the Jet (Access) engine behind System.Data.OleDb: Jet's VBA functions as the
' program's queries call them, given to SQLite as functions (JetSql renames the calls).
' Dates travel as text 'yyyy-MM-dd HH:mm:ss'; True is -1 and False 0, as in Jet.
Imports System.Globalization
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class JetFunctions
        Private Shared _registered As Boolean

        Friend Shared Sub Register()
            If _registered Then Return
            _registered = True
            For Each t In GetType(JetFunctions).Assembly.GetTypes()
                If t.IsSubclassOf(GetType(SqliteFunction)) AndAlso t.GetCustomAttributes(GetType(SqliteFunctionAttribute), False).Length > 0 Then
                    SqliteFunction.RegisterFunction(t)
                End If
            Next
        End Sub

        Friend Shared Function IsNull(v As Object) As Boolean
            Return v Is Nothing OrElse v Is DBNull.Value
        End Function

        ' A value as Jet turns it into text: Null as "", whole doubles without ".0", dates in the
        ' current culture's general form.
        Friend Shared Function Text(v As Object) As String
            If IsNull(v) Then Return ""
            If TypeOf v Is Double Then Return CStr(CDbl(v))
            If TypeOf v Is String Then
                Dim d As Date
                If JetSql.TryIsoDate(CStr(v), d) Then Return CStr(d)
            End If
            Return Convert.ToString(v, CultureInfo.CurrentCulture)
        End Function

        Friend Shared Function Num(v As Object) As Object
            If TypeOf v Is String Then
                Dim d As Double
                If Double.TryParse(CStr(v), NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
                Dim dt As Date
                If JetSql.TryIsoDate(CStr(v), dt) Then Return dt.ToOADate()
                Return Conversion.Val(v)
            End If
            Return v
        End Function

        Friend Shared Function ToDate(v As Object) As Date
            If TypeOf v Is String Then
                Dim d As Date
                If JetSql.TryIsoDate(CStr(v), d) Then Return d
                Return JetSql.ParseDate(CStr(v))
            End If
            If TypeOf v Is Date Then Return CDate(v)
            Return Date.FromOADate(Convert.ToDouble(v))
        End Function

        Friend Shared Function Bool(b As Boolean) As Long
            Return If(b, -1L, 0L)
        End Function

        Friend Shared Function Truth(v As Object) As Boolean
            If IsNull(v) Then Return False
            If TypeOf v Is String Then
                Dim s = CStr(v)
                If String.Equals(s, "True", StringComparison.OrdinalIgnoreCase) Then Return True
                If String.Equals(s, "False", StringComparison.OrdinalIgnoreCase) Then Return False
            End If
            Return Convert.ToDouble(Num(v)) <> 0
        End Function
    End Class

    <SqliteFunction(Name:="JCAT", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class JetCat
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Dim sb As New Text.StringBuilder
            For Each a In args
                sb.Append(JetFunctions.Text(a))
            Next
            Return sb.ToString()
        End Function
    End Class

    ' "+" where one side is text: Jet joins the texts, and Null gives Null.
    <SqliteFunction(Name:="JPLUS", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class JetPlus
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            For Each a In args
                If JetFunctions.IsNull(a) Then Return DBNull.Value
            Next
            Dim sb As New Text.StringBuilder
            For Each a In args
                sb.Append(JetFunctions.Text(a))
            Next
            Return sb.ToString()
        End Function
    End Class

    <SqliteFunction(Name:="JISNULL", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetIsNull
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Return JetFunctions.Bool(JetFunctions.IsNull(args(0)))
        End Function
    End Class

    <SqliteFunction(Name:="JNZ", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class JetNz
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If Not JetFunctions.IsNull(args(0)) Then Return args(0)
            If args.Length > 1 Then Return args(1)
            Return ""
        End Function
    End Class

    ' With a text on either side, Jet's IIf gives text: IIf(IsNull(Mark), "", Mark) reads "18".
    <SqliteFunction(Name:="JIIF", Arguments:=3, FuncType:=FunctionType.Scalar)>
    Friend Class JetIIf
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Dim v = If(JetFunctions.Truth(args(0)), args(1), args(2))
            If Not JetFunctions.IsNull(v) AndAlso (TypeOf args(1) Is String OrElse TypeOf args(2) Is String) Then Return JetFunctions.Text(v)
            Return v
        End Function
    End Class

    <SqliteFunction(Name:="JSWITCH", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class JetSwitch
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            For i = 0 To args.Length - 2 Step 2
                If JetFunctions.Truth(args(i)) Then Return args(i + 1)
            Next
            Return DBNull.Value
        End Function
    End Class

    <SqliteFunction(Name:="JVAL", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetVal
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            If TypeOf args(0) Is String Then Return Conversion.Val(CStr(args(0)))
            Return Convert.ToDouble(args(0))
        End Function
    End Class

    <SqliteFunction(Name:="JCSTR", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetCStr
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            Return JetFunctions.Text(args(0))
        End Function
    End Class

    <SqliteFunction(Name:="JCLNG", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetCLng
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            Return CLng(CInt(JetFunctions.Num(args(0))))
        End Function
    End Class

    <SqliteFunction(Name:="JCINT", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetCInt
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            Return CLng(CShort(JetFunctions.Num(args(0))))
        End Function
    End Class

    <SqliteFunction(Name:="JCDBL", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetCDbl
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            Return CDbl(JetFunctions.Num(args(0)))
        End Function
    End Class

    <SqliteFunction(Name:="JCBOOL", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetCBool
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            Return JetFunctions.Bool(JetFunctions.Truth(args(0)))
        End Function
    End Class

    <SqliteFunction(Name:="JCDATE", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetCDate
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            Return JetSql.IsoText(JetFunctions.ToDate(args(0)))
        End Function
    End Class

    <SqliteFunction(Name:="JFORMAT", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class JetFormat
        Inherits SqliteFunction
        ''' <summary>
        ''' In this stub, Format's third and fourth arguments (first day of week, first week of
        ''' year) are ignored. Jet's Format uses them for week-based formats.
        ''' </summary>
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            Dim v As Object = args(0)
            Dim d As Date
            If TypeOf v Is String AndAlso JetSql.TryIsoDate(CStr(v), d) Then v = d
            If args.Length < 2 OrElse JetFunctions.IsNull(args(1)) Then Return JetFunctions.Text(v)
            Return Strings.Format(v, JetFunctions.Text(args(1)))
        End Function
    End Class

    <SqliteFunction(Name:="JMID", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class JetMid
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            If args.Length > 2 Then Return Strings.Mid(JetFunctions.Text(args(0)), CInt(args(1)), CInt(args(2)))
            Return Strings.Mid(JetFunctions.Text(args(0)), CInt(args(1)))
        End Function
    End Class

    <SqliteFunction(Name:="JLEFT", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetLeft
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            Return Strings.Left(JetFunctions.Text(args(0)), CInt(args(1)))
        End Function
    End Class

    <SqliteFunction(Name:="JRIGHT", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetRight
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            Return Strings.Right(JetFunctions.Text(args(0)), CInt(args(1)))
        End Function
    End Class

    <SqliteFunction(Name:="JLEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetLen
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            Return CLng(JetFunctions.Text(args(0)).Length)
        End Function
    End Class

    <SqliteFunction(Name:="JTRIM", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetTrim
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            Return JetFunctions.Text(args(0)).Trim(" "c)
        End Function
    End Class

    <SqliteFunction(Name:="JUCASE", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetUCase
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            Return JetFunctions.Text(args(0)).ToUpper()
        End Function
    End Class

    <SqliteFunction(Name:="JLCASE", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetLCase
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            Return JetFunctions.Text(args(0)).ToLower()
        End Function
    End Class

    <SqliteFunction(Name:="JINSTR", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class JetInStr
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            For Each a In args
                If JetFunctions.IsNull(a) Then Return DBNull.Value
            Next
            ' A fourth (compare) argument is ignored here, and the search always ignores case.
            ' Jet's InStr compares case-sensitively when that argument is 0.
            If args.Length >= 3 Then Return CLng(Strings.InStr(CInt(args(0)), JetFunctions.Text(args(1)), JetFunctions.Text(args(2)), CompareMethod.Text))
            Return CLng(Strings.InStr(JetFunctions.Text(args(0)), JetFunctions.Text(args(1)), CompareMethod.Text))
        End Function
    End Class

    <SqliteFunction(Name:="JROUND", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class JetRound
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            Dim places = If(args.Length > 1, CInt(args(1)), 0)
            Return CDbl(Math.Round(CDec(JetFunctions.Num(args(0))), places, MidpointRounding.ToEven))
        End Function
    End Class

    <SqliteFunction(Name:="JINT", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetInt
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            Dim v = JetFunctions.Num(args(0))
            If TypeOf v Is Long Then Return v
            Return Math.Floor(CDbl(v))
        End Function
    End Class

    <SqliteFunction(Name:="JFIX", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetFix
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            Dim v = JetFunctions.Num(args(0))
            If TypeOf v Is Long Then Return v
            Return Math.Truncate(CDbl(v))
        End Function
    End Class

    <SqliteFunction(Name:="JSTR", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetStr
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            Return Conversion.Str(JetFunctions.Num(args(0)))
        End Function
    End Class

    <SqliteFunction(Name:="JCHR", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetChr
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Return CStr(Strings.ChrW(CInt(args(0))))
        End Function
    End Class

    <SqliteFunction(Name:="JDATE", Arguments:=0, FuncType:=FunctionType.Scalar)>
    Friend Class JetDate
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Return JetSql.IsoText(Date.Today)
        End Function
    End Class

    <SqliteFunction(Name:="JNOW", Arguments:=0, FuncType:=FunctionType.Scalar)>
    Friend Class JetNow
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Return JetSql.IsoText(Date.Now)
        End Function
    End Class

    <SqliteFunction(Name:="JYEAR", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetYear
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            Return CLng(JetFunctions.ToDate(args(0)).Year)
        End Function
    End Class

    <SqliteFunction(Name:="JMONTH", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetMonth
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            Return CLng(JetFunctions.ToDate(args(0)).Month)
        End Function
    End Class

    <SqliteFunction(Name:="JDAY", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class JetDay
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(0)) Then Return DBNull.Value
            Return CLng(JetFunctions.ToDate(args(0)).Day)
        End Function
    End Class

    <SqliteFunction(Name:="JDATEDIFF", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class JetDateDiff
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(1)) OrElse JetFunctions.IsNull(args(2)) Then Return DBNull.Value
            ' DateDiff's fourth and fifth arguments are not passed on, so week intervals always
            ' count from Sunday. Jet's DateDiff takes the first day of the week and of the year
            ' from them.
            Return DateAndTime.DateDiff(CStr(args(0)), JetFunctions.ToDate(args(1)), JetFunctions.ToDate(args(2)))
        End Function
    End Class

    <SqliteFunction(Name:="JDATEADD", Arguments:=3, FuncType:=FunctionType.Scalar)>
    Friend Class JetDateAdd
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If JetFunctions.IsNull(args(1)) OrElse JetFunctions.IsNull(args(2)) Then Return DBNull.Value
            Return JetSql.IsoText(DateAndTime.DateAdd(CStr(args(0)), CDbl(JetFunctions.Num(args(1))), JetFunctions.ToDate(args(2))))
        End Function
    End Class

End Namespace
