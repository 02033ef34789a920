' Stand-in for Microsoft SQL Server: translates T-SQL (parsed with ScriptDom) into MariaDB SQL,
' construct by construct: every fragment is written out from its tokens, except the constructs
' MariaDB spells differently, which have their own rule below.
Imports System.Collections.Concurrent
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.SqlServer.TransactSql.ScriptDom

Public Enum UnitKind
    Query
    Dml
    Ddl
    Other
    Use
    [Nothing]
End Enum

Public Class SqlUnit
    Public Sql As String
    Public Kind As UnitKind
    Public CurCmd As Integer
    Public AfterSql As List(Of String)
    Public Sub New(sql As String, kind As UnitKind, Optional curCmd As Integer = 0)
        Me.Sql = sql : Me.Kind = kind : Me.CurCmd = curCmd
    End Sub
End Class

Public Class TranslateException
    Inherits Exception
    Public Number As Integer
    Public Sub New(number As Integer, message As String)
        MyBase.New(message)
        Me.Number = number
    End Sub
End Class

Public Class Translator
    Private ReadOnly _schema As SchemaCache
    Private ReadOnly _db As String
    Private ReadOnly _params As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _varTypes As New Dictionary(Of String, DataTypeReference)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _paramKinds As New Dictionary(Of String, Char)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _subst As New Stack(Of Dictionary(Of String, String))
    Private ReadOnly _scopes As New List(Of Dictionary(Of String, String))
    Private ReadOnly _naming As New HashSet(Of QuerySpecification)
    Private _exprN As Integer
    ' While a HAVING clause is written: the source text of its query's GROUP BY expressions (not plain columns).
    Private _havingGroups As HashSet(Of String)
    Private _aliasN As Integer
    ' compound-statement state
    Private _cursorDecls As New List(Of String)
    Private _cursorNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Private _localDecls As New List(Of String)
    Private _localNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _loops As New Stack(Of String)
    Private _loopN As Integer

    Public Sub New(schema As SchemaCache, db As String)
        _schema = schema
        _db = db
    End Sub

    Public Sub AddParameter(name As String, literal As String, typeName As String)
        If Not name.StartsWith("@") Then name = "@" & name
        _params(name) = literal
        If Not String.IsNullOrEmpty(typeName) Then
            _paramKinds(name) = SchemaCache.KindOfType(Regex.Replace(typeName, "\(.*", ""))
        End If
    End Sub

    ' ================= batches =================
    Public Shared Function Parse(sql As String) As TSqlScript
        Dim p As New TSql160Parser(True)
        Dim errs As IList(Of ParseError) = Nothing
        Dim frag = p.Parse(New StringReader(sql), errs)
        If errs IsNot Nothing AndAlso errs.Count > 0 Then
            Dim e = errs(0)
            Throw New TranslateException(102, e.Message & " (line " & e.Line & ", column " & e.Column & ")")
        End If
        Return CType(frag, TSqlScript)
    End Function

    Public Function TranslateBatch(sql As String) As List(Of SqlUnit)
        Dim script = Parse(sql)
        Dim units As New List(Of SqlUnit)
        For Each b In script.Batches
            Dim stmts = b.Statements.ToList()
            CollectDeclarations(stmts)
            If NeedsCompound(stmts) Then
                units.Add(New SqlUnit(Compound(stmts), UnitKind.Other))
            Else
                For Each st In stmts
                    Dim u = Simple(st)
                    If u IsNot Nothing Then units.Add(u)
                Next
            End If
        Next
        Return units
    End Function

    Private Sub CollectDeclarations(stmts As IEnumerable(Of TSqlStatement))
        For Each st In stmts
            Dim v As New DeclVisitor()
            st.Accept(v)
            For Each d In v.Found
                _varTypes(d.VariableName.Value) = d.DataType
            Next
        Next
    End Sub

    Private Class DeclVisitor
        Inherits TSqlFragmentVisitor
        Public Found As New List(Of DeclareVariableElement)
        Public Overrides Sub Visit(node As DeclareVariableElement)
            Found.Add(node)
        End Sub
    End Class

    Private Class CompoundVisitor
        Inherits TSqlFragmentVisitor
        Public Needs As Boolean
        Public Overrides Sub Visit(node As IfStatement)
            Needs = True
        End Sub
        Public Overrides Sub Visit(node As WhileStatement)
            Needs = True
        End Sub
        Public Overrides Sub Visit(node As TryCatchStatement)
            Needs = True
        End Sub
        Public Overrides Sub Visit(node As BeginEndBlockStatement)
            Needs = True
        End Sub
        Public Overrides Sub Visit(node As DeclareCursorStatement)
            Needs = True
        End Sub
        Public Overrides Sub Visit(node As FetchCursorStatement)
            Needs = True
        End Sub
        Public Overrides Sub Visit(node As ReturnStatement)
            Needs = True
        End Sub
        Public Overrides Sub Visit(node As RaiseErrorStatement)
            Needs = True
        End Sub
        Public Overrides Sub Visit(node As ThrowStatement)
            Needs = True
        End Sub
    End Class

    Private Shared Function NeedsCompound(stmts As List(Of TSqlStatement)) As Boolean
        For Each st In stmts
            If TypeOf st Is CreateFunctionStatement OrElse TypeOf st Is AlterFunctionStatement OrElse TypeOf st Is CreateProcedureStatement OrElse TypeOf st Is CreateViewStatement Then Continue For
            Dim v As New CompoundVisitor()
            st.Accept(v)
            If v.Needs Then Return True
        Next
        Return False
    End Function

    ' ================= simple statements =================
    Private Function Simple(st As TSqlStatement) As SqlUnit
        Select Case True
            Case TypeOf st Is SelectStatement
                Dim s = CType(st, SelectStatement)
                Dim sql = SelectStmt(s)
                If s.Into IsNot Nothing Then Return New SqlUnit(sql, UnitKind.Ddl)
                If IsAssignmentSelect(s) Then Return New SqlUnit(sql, UnitKind.Other)
                Return New SqlUnit(sql, UnitKind.Query)
            Case TypeOf st Is InsertStatement
                Return New SqlUnit(InsertStmt(CType(st, InsertStatement)), UnitKind.Dml, &HC3)
            Case TypeOf st Is UpdateStatement
                Return New SqlUnit(UpdateStmt(CType(st, UpdateStatement)), UnitKind.Dml, &HC5)
            Case TypeOf st Is DeleteStatement
                Return New SqlUnit(DeleteStmt(CType(st, DeleteStatement)), UnitKind.Dml, &HC4)
            Case TypeOf st Is UseStatement
                Return New SqlUnit(CType(st, UseStatement).DatabaseName.Value, UnitKind.Use)
            Case TypeOf st Is CreateTableStatement, TypeOf st Is CreateViewStatement, TypeOf st Is AlterViewStatement,
                 TypeOf st Is CreateIndexStatement, TypeOf st Is DropTableStatement, TypeOf st Is DropViewStatement,
                 TypeOf st Is CreateFunctionStatement, TypeOf st Is AlterFunctionStatement, TypeOf st Is AlterTableStatement,
                 TypeOf st Is TruncateTableStatement, TypeOf st Is CreateDatabaseStatement, TypeOf st Is DropFunctionStatement
                Dim sql = Stmt(st)
                If sql = "" Then Return Nothing
                Return New SqlUnit(sql, UnitKind.Ddl)
        End Select
        Dim other = Stmt(st)
        If other = "" Then Return Nothing
        Return New SqlUnit(other, UnitKind.Other)
    End Function

    Private Shared Function IsAssignmentSelect(s As SelectStatement) As Boolean
        Dim q = TryCast(s.QueryExpression, QuerySpecification)
        Return q IsNot Nothing AndAlso q.SelectElements.Count > 0 AndAlso TypeOf q.SelectElements(0) Is SelectSetVariable
    End Function

    ' One statement as MariaDB text (no trailing semicolon); "" when it has nothing to do.
    Private Function Stmt(st As TSqlStatement) As String
        Select Case True
            Case TypeOf st Is SelectStatement : Return SelectStmt(CType(st, SelectStatement))
            Case TypeOf st Is InsertStatement : Return InsertStmt(CType(st, InsertStatement))
            Case TypeOf st Is UpdateStatement : Return UpdateStmt(CType(st, UpdateStatement))
            Case TypeOf st Is DeleteStatement : Return DeleteStmt(CType(st, DeleteStatement))
            Case TypeOf st Is DeclareVariableStatement
                Dim parts As New List(Of String)
                For Each d In CType(st, DeclareVariableStatement).Declarations
                    ' Declared variables become MariaDB user variables, which keep their value for
                    ' the whole connection and have no declared type, whereas SQL Server variables
                    ' are typed and live only for their batch.
                    parts.Add("@" & VarName(d.VariableName.Value) & " = " & If(d.Value Is Nothing, "NULL", Rx(d.Value)))
                Next
                Return "SET " & String.Join(", ", parts)
            Case TypeOf st Is SetVariableStatement
                Dim s = CType(st, SetVariableStatement)
                Dim v = "@" & VarName(s.Variable.Name)
                Return "SET " & v & " = " & Assign(v, s.Variable, s.AssignmentKind, s.Expression)
            Case TypeOf st Is BeginTransactionStatement : Return "START TRANSACTION"
            Case TypeOf st Is CommitTransactionStatement : Return "COMMIT"
            Case TypeOf st Is RollbackTransactionStatement
                ' A transaction or savepoint name is ignored, so ROLLBACK TRANSACTION to a
                ' savepoint rolls back everything, whereas SQL Server rolls back only to that
                ' savepoint.
                Return "ROLLBACK"
            Case TypeOf st Is SaveTransactionStatement
                Return "SAVEPOINT " & Qt(CType(st, SaveTransactionStatement).Name.Value)
            ' These produce no SQL: PRINT text is never returned, isolation levels and SET options
            ' such as NOCOUNT or DATEFIRST are not applied, and explicit identity values are taken
            ' whatever IDENTITY_INSERT says, unlike SQL Server.
            Case TypeOf st Is PredicateSetStatement, TypeOf st Is SetTransactionIsolationLevelStatement, TypeOf st Is SetIdentityInsertStatement,
                 TypeOf st Is SetOnOffStatement, TypeOf st Is PrintStatement, TypeOf st Is SetCommandStatement
                Return ""
            Case TypeOf st Is UseStatement
                Return "USE " & Qt(_schema.MapDatabase(CType(st, UseStatement).DatabaseName.Value))
            Case TypeOf st Is CreateTableStatement : Return CreateTable(CType(st, CreateTableStatement))
            Case TypeOf st Is CreateViewStatement, TypeOf st Is AlterViewStatement
                Dim v = CType(st, ViewStatementBody)
                MarkNaming(v.SelectStatement.QueryExpression)
                Dim cols = If(v.Columns IsNot Nothing AndAlso v.Columns.Count > 0, " (" & String.Join(", ", v.Columns.Select(Function(c) Qt(c.Value))) & ")", "")
                Return "CREATE OR REPLACE VIEW " & ObjName(v.SchemaObjectName) & cols & " AS " & Rx(v.SelectStatement.QueryExpression)
            Case TypeOf st Is CreateFunctionStatement, TypeOf st Is AlterFunctionStatement
                Return CreateFunction(CType(st, FunctionStatementBody))
            Case TypeOf st Is CreateIndexStatement
                Dim ci = CType(st, CreateIndexStatement)
                Return "CREATE " & If(ci.Unique, "UNIQUE ", "") & "INDEX " & Qt(ci.Name.Value) & " ON " & ObjName(ci.OnName) & " (" &
                    String.Join(", ", ci.Columns.Select(Function(c) ColName(c.Column) & If(c.SortOrder = SortOrder.Descending, " DESC", ""))) & ")"
            Case TypeOf st Is DropTableStatement
                Dim d = CType(st, DropTableStatement)
                Dim parts As New List(Of String)
                For Each o In d.Objects
                    If o.BaseIdentifier.Value.StartsWith("#") Then
                        parts.Add("DROP TEMPORARY TABLE IF EXISTS " & ObjName(o))
                    Else
                        parts.Add("DROP TABLE " & If(d.IsIfExists, "IF EXISTS ", "") & ObjName(o))
                    End If
                Next
                Return String.Join(";" & vbLf, parts)
            Case TypeOf st Is DropViewStatement
                Dim d = CType(st, DropViewStatement)
                Return "DROP VIEW " & If(d.IsIfExists, "IF EXISTS ", "") & String.Join(", ", d.Objects.Select(Function(o) ObjName(o)))
            Case TypeOf st Is DropFunctionStatement
                Dim d = CType(st, DropFunctionStatement)
                Return String.Join(";" & vbLf, d.Objects.Select(Function(o) "DELETE FROM `__standin_tvf` WHERE name = " & StrLit(o.BaseIdentifier.Value)))
            Case TypeOf st Is TruncateTableStatement
                Return "TRUNCATE TABLE " & ObjName(CType(st, TruncateTableStatement).TableName)
            Case TypeOf st Is CreateDatabaseStatement
                Return "CREATE DATABASE IF NOT EXISTS " & Qt(_schema.MapDatabase(CType(st, CreateDatabaseStatement).DatabaseName.Value, False))
            Case TypeOf st Is AlterTableAddTableElementStatement
                Return AlterTableAdd(CType(st, AlterTableAddTableElementStatement))
            Case TypeOf st Is AlterTableConstraintModificationStatement
                ' ALTER TABLE ... CHECK or NOCHECK CONSTRAINT does nothing here, whereas SQL
                ' Server turns checking of that constraint on or off.
                Return ""
            Case TypeOf st Is ExecuteStatement
                Return ExecStmt(CType(st, ExecuteStatement))
            Case TypeOf st Is BeginEndBlockStatement, TypeOf st Is IfStatement, TypeOf st Is WhileStatement, TypeOf st Is TryCatchStatement
                Return CStmt(st).TrimEnd().TrimEnd(";"c)
        End Select
        Return RenderDefault(st).Trim().TrimEnd(";"c)
    End Function

    Private Function ExecStmt(st As ExecuteStatement) As String
        Dim pr = TryCast(st.ExecuteSpecification.ExecutableEntity, ExecutableProcedureReference)
        If pr Is Nothing OrElse pr.ProcedureReference Is Nothing OrElse pr.ProcedureReference.ProcedureReference Is Nothing Then
            ' EXEC of a string or variable is rejected, whereas SQL Server runs the dynamic SQL.
            Throw New TranslateException(50000, "EXEC of dynamic SQL is not supported by the stand-in")
        End If
        Dim args = pr.Parameters.Select(Function(p) Rx(p.ParameterValue))
        Return "CALL " & ObjName(pr.ProcedureReference.ProcedureReference.Name) & "(" & String.Join(", ", args) & ")"
    End Function

    ' ================= compound (procedural) batches =================
    Private Function Compound(stmts As List(Of TSqlStatement)) As String
        Dim body As New StringBuilder()
        For Each st In stmts : body.Append(CStmt(st)) : Next
        Dim sb As New StringBuilder()
        sb.Append("BEGIN NOT ATOMIC" & vbLf & "__main: BEGIN" & vbLf)
        For Each d In _localDecls : sb.Append(d & ";" & vbLf) : Next
        For Each d In _cursorDecls : sb.Append(d & ";" & vbLf) : Next
        If _cursorDecls.Count > 0 Then sb.Append("DECLARE CONTINUE HANDLER FOR NOT FOUND SET @__fs = -1;" & vbLf)
        sb.Append(body)
        sb.Append("END __main;" & vbLf & "END")
        Return sb.ToString()
    End Function

    Private Function CList(stmts As IEnumerable(Of TSqlStatement)) As String
        Dim sb As New StringBuilder()
        For Each s In stmts : sb.Append(CStmt(s)) : Next
        If sb.Length = 0 Then Return "DO 0;" & vbLf
        Return sb.ToString()
    End Function

    Private Function Flatten(st As TSqlStatement) As String
        If TypeOf st Is BeginEndBlockStatement Then Return CList(CType(st, BeginEndBlockStatement).StatementList.Statements)
        Dim s = CStmt(st)
        Return If(s = "", "DO 0;" & vbLf, s)
    End Function

    Private Sub AddLocal(name As String, type As String)
        If _localNames.Add(name) Then _localDecls.Add("DECLARE " & name & " " & type)
    End Sub

    Private Function CStmt(st As TSqlStatement) As String
        Select Case True
            Case TypeOf st Is IfStatement
                Dim i = CType(st, IfStatement)
                Dim s = "IF " & Rx(i.Predicate) & " THEN" & vbLf & Flatten(i.ThenStatement)
                If i.ElseStatement IsNot Nothing Then s &= "ELSE" & vbLf & Flatten(i.ElseStatement)
                Return s & "END IF;" & vbLf
            Case TypeOf st Is WhileStatement
                Dim w = CType(st, WhileStatement)
                _loopN += 1
                Dim lbl = "__w" & _loopN
                _loops.Push(lbl)
                Dim s = lbl & ": WHILE " & Rx(w.Predicate) & " DO" & vbLf & Flatten(w.Statement) & "END WHILE " & lbl & ";" & vbLf
                _loops.Pop()
                Return s
            Case TypeOf st Is BreakStatement
                Return If(_loops.Count > 0, "LEAVE " & _loops.Peek(), "LEAVE __main") & ";" & vbLf
            Case TypeOf st Is ContinueStatement
                Return If(_loops.Count > 0, "ITERATE " & _loops.Peek() & ";" & vbLf, "")
            Case TypeOf st Is ReturnStatement
                Return "LEAVE __main;" & vbLf
            Case TypeOf st Is BeginEndBlockStatement
                Return "BEGIN" & vbLf & CList(CType(st, BeginEndBlockStatement).StatementList.Statements) & "END;" & vbLf
            Case TypeOf st Is TryCatchStatement
                Dim t = CType(st, TryCatchStatement)
                Return "BEGIN" & vbLf & "DECLARE EXIT HANDLER FOR SQLEXCEPTION" & vbLf & "BEGIN" & vbLf &
                    "GET DIAGNOSTICS CONDITION 1 @__errmsg = MESSAGE_TEXT, @__errno = MYSQL_ERRNO;" & vbLf &
                    CList(t.CatchStatements.Statements) & "END;" & vbLf &
                    CList(t.TryStatements.Statements) & "END;" & vbLf
            Case TypeOf st Is DeclareCursorStatement
                Dim d = CType(st, DeclareCursorStatement)
                If _cursorNames.Add(d.Name.Value) Then
                    _cursorDecls.Add("DECLARE " & Qt(d.Name.Value) & " CURSOR FOR " & SelectStmt(d.CursorDefinition.Select))
                End If
                Return ""
            Case TypeOf st Is OpenCursorStatement
                Return "OPEN " & Qt(CType(st, OpenCursorStatement).Cursor.Name.Value) & ";" & vbLf
            Case TypeOf st Is CloseCursorStatement
                Return "CLOSE " & Qt(CType(st, CloseCursorStatement).Cursor.Name.Value) & ";" & vbLf
            Case TypeOf st Is DeallocateCursorStatement
                Return ""
            Case TypeOf st Is FetchCursorStatement
                Dim f = CType(st, FetchCursorStatement)
                Dim locals As New List(Of String)
                Dim sets As New List(Of String)
                For Each v In f.IntoVariables
                    Dim nm = VarName(v.Name)
                    Dim loc = "__c_" & nm
                    Dim dt As DataTypeReference = Nothing
                    _varTypes.TryGetValue(v.Name, dt)
                    AddLocal(loc, If(dt Is Nothing, "VARCHAR(4000)", DdlType(dt, False)))
                    locals.Add(loc)
                    sets.Add("@" & nm & " = " & loc)
                Next
                Dim s = "SET @__fs = 0;" & vbLf & "FETCH " & Qt(f.Cursor.Name.Value)
                If locals.Count > 0 Then s &= " INTO " & String.Join(", ", locals)
                s &= ";" & vbLf
                If sets.Count > 0 Then s &= "IF @__fs = 0 THEN SET " & String.Join(", ", sets) & "; END IF;" & vbLf
                Return s
            Case TypeOf st Is RaiseErrorStatement
                AddLocal("__msg", "VARCHAR(2048)")
                ' Only the message of RAISERROR is used: severity, state and printf-style
                ' arguments are ignored, so even severity 10 or lower stops execution as an error,
                ' whereas SQL Server treats those as informational and substitutes the arguments.
                Return "SET __msg = " & Rx(CType(st, RaiseErrorStatement).FirstParameter) & ";" & vbLf & "SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = __msg;" & vbLf
            Case TypeOf st Is ThrowStatement
                Dim t = CType(st, ThrowStatement)
                If t.Message Is Nothing Then Return "RESIGNAL;" & vbLf
                AddLocal("__msg", "VARCHAR(2048)")
                ' The error number and state given to THROW are dropped and the error always
                ' carries SQLSTATE 45000, whereas SQL Server raises the given number.
                Return "SET __msg = " & Rx(t.Message) & ";" & vbLf & "SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = __msg;" & vbLf
        End Select
        Dim x = Stmt(st)
        If x = "" Then Return ""
        Return x & ";" & vbLf
    End Function

    ' ================= DML =================
    Private Sub MarkNaming(qe As QueryExpression)
        While True
            If TypeOf qe Is BinaryQueryExpression Then
                qe = CType(qe, BinaryQueryExpression).FirstQueryExpression
            ElseIf TypeOf qe Is QueryParenthesisExpression Then
                qe = CType(qe, QueryParenthesisExpression).QueryExpression
            Else
                Exit While
            End If
        End While
        If TypeOf qe Is QuerySpecification Then _naming.Add(CType(qe, QuerySpecification))
    End Sub

    Private Function SelectStmt(s As SelectStatement) As String
        If s.WithCtesAndXmlNamespaces IsNot Nothing Then
            ' Common table expressions are rejected outright, whereas SQL Server runs queries that
            ' begin with WITH.
            Throw New TranslateException(50000, "WITH (common table expressions) is not supported by the stand-in")
        End If
        MarkNaming(s.QueryExpression)
        Dim q = TryCast(s.QueryExpression, QuerySpecification)
        If s.Into IsNot Nothing Then
            Dim isTempTable = s.Into.BaseIdentifier.Value.StartsWith("#")
            Return "CREATE " & If(isTempTable, "TEMPORARY ", "") & "TABLE " & ObjName(s.Into) & " AS " & Rx(s.QueryExpression)
        End If
        ' SELECT @a = x, @b = y without FROM: plain SET
        If q IsNot Nothing AndAlso q.FromClause Is Nothing AndAlso q.SelectElements.All(Function(e) TypeOf e Is SelectSetVariable) Then
            Return "SET " & String.Join(", ", q.SelectElements.Cast(Of SelectSetVariable)().Select(Function(e) "@" & VarName(e.Variable.Name) & " = " & Assign("@" & VarName(e.Variable.Name), e.Variable, e.AssignmentKind, e.Expression)))
        End If
        Return Rx(s.QueryExpression)
    End Function

    Private Function Assign(v As String, var As VariableReference, kind As AssignmentKind, e As ScalarExpression) As String
        Dim x = Rx(e)
        Select Case kind
            Case AssignmentKind.Equals : Return x
            Case AssignmentKind.AddEquals
                If KindOfVar(var.Name) = "S"c OrElse KindOf(e) = "S"c Then Return "CONCAT(" & v & ", " & x & ")"
                Return v & " + (" & x & ")"
            Case AssignmentKind.SubtractEquals : Return v & " - (" & x & ")"
            Case AssignmentKind.MultiplyEquals : Return v & " * (" & x & ")"
            Case AssignmentKind.DivideEquals : Return v & " / (" & x & ")"
        End Select
        Return x
    End Function

    Private Function InsertStmt(s As InsertStatement) As String
        Dim sp = s.InsertSpecification
        Dim sb As New StringBuilder("INSERT INTO ")
        sb.Append(TableRefName(sp.Target))
        If sp.Columns IsNot Nothing AndAlso sp.Columns.Count > 0 Then
            sb.Append(" (" & String.Join(", ", sp.Columns.Select(Function(c) ColName(c))) & ")")
        End If
        sb.Append(" ")
        Select Case True
            Case TypeOf sp.InsertSource Is ValuesInsertSource
                Dim v = CType(sp.InsertSource, ValuesInsertSource)
                If v.IsDefaultValues Then
                    sb.Append("VALUES ()")
                Else
                    Dim cols = If(sp.Columns, New List(Of ColumnReferenceExpression)())
                    sb.Append("VALUES " & String.Join(", ", v.RowValues.Select(Function(r) "(" & String.Join(", ", r.ColumnValues.Select(Function(c, i) If(i < cols.Count, ValueFor(sp.Target, cols(i), c), Rx(c)))) & ")")))
                End If
            Case TypeOf sp.InsertSource Is SelectInsertSource
                sb.Append(Rx(CType(sp.InsertSource, SelectInsertSource).Select))
            Case Else
                ' INSERT ... EXEC is rejected, whereas SQL Server inserts the rows the procedure
                ' returns.
                Throw New TranslateException(50000, "INSERT ... EXEC is not supported by the stand-in")
        End Select
        Return sb.ToString()
    End Function

    ' The value written to a column: a string literal stored in a text column stays as written (a date-like
    ' text is not turned into a date there), any other value as Rx writes it.
    Private _updateTarget As TableReference

    Private Function ValueFor(target As TableReference, col As ColumnReferenceExpression, value As ScalarExpression) As String
        Dim lit = TryCast(value, StringLiteral)
        If lit Is Nothing OrElse target Is Nothing OrElse col Is Nothing OrElse col.MultiPartIdentifier Is Nothing Then Return Rx(value)
        Dim n = TryCast(target, NamedTableReference)
        If n Is Nothing Then Return Rx(value)
        Dim db = If(n.SchemaObject.DatabaseIdentifier IsNot Nothing AndAlso n.SchemaObject.DatabaseIdentifier.Value <> "", _schema.MapDatabase(n.SchemaObject.DatabaseIdentifier.Value), _db)
        If _schema.ColumnKind(db, n.SchemaObject.BaseIdentifier.Value, col.MultiPartIdentifier.Identifiers.Last().Value) = "S"c Then Return StrLitRaw(lit.Value)
        Return Rx(value)
    End Function

    ' Name a DML target refers to (the alias or the table as written).
    Private Shared Function TargetName(t As TableReference) As String
        Dim n = TryCast(t, NamedTableReference)
        If n Is Nothing Then Return Nothing
        Return n.SchemaObject.BaseIdentifier.Value
    End Function

    ' The name a DML target binds to in its FROM clause: the target itself when the FROM names it (alias
    ' or unaliased table), else the alias of the one FROM reference to the same table (SQL Server binds
    ' "UPDATE T ... FROM T AS A" to A), else Nothing (the target is a table of its own).
    Private Shared Function TargetInFrom(refs As IList(Of TableReference), target As TableReference) As String
        Dim name = TargetName(target)
        If name Is Nothing Then Return Nothing
        If FromHas(refs, name) Then Return name
        Dim found As New List(Of NamedTableReference)
        For Each t In refs
            SameTable(t, name, found)
        Next
        If found.Count = 1 AndAlso found(0).Alias IsNot Nothing Then Return found(0).Alias.Value
        Return Nothing
    End Function

    Private Shared Sub SameTable(t As TableReference, name As String, found As List(Of NamedTableReference))
        Select Case True
            Case TypeOf t Is JoinTableReference
                Dim j = CType(t, JoinTableReference)
                SameTable(j.FirstTableReference, name, found)
                SameTable(j.SecondTableReference, name, found)
            Case TypeOf t Is JoinParenthesisTableReference
                SameTable(CType(t, JoinParenthesisTableReference).Join, name, found)
            Case TypeOf t Is NamedTableReference
                Dim n = CType(t, NamedTableReference)
                If n.SchemaObject.BaseIdentifier.Value.Equals(name, StringComparison.OrdinalIgnoreCase) Then found.Add(n)
        End Select
    End Sub

    Private Shared Function FromHas(refs As IList(Of TableReference), name As String) As Boolean
        For Each t In refs
            If FromHasOne(t, name) Then Return True
        Next
        Return False
    End Function

    Private Shared Function FromHasOne(t As TableReference, name As String) As Boolean
        Select Case True
            Case TypeOf t Is JoinTableReference
                Dim j = CType(t, JoinTableReference)
                Return FromHasOne(j.FirstTableReference, name) OrElse FromHasOne(j.SecondTableReference, name)
            Case TypeOf t Is JoinParenthesisTableReference
                Return FromHasOne(CType(t, JoinParenthesisTableReference).Join, name)
            Case TypeOf t Is TableReferenceWithAlias
                Dim a = CType(t, TableReferenceWithAlias)
                If a.Alias IsNot Nothing AndAlso a.Alias.Value.Equals(name, StringComparison.OrdinalIgnoreCase) Then Return True
                Dim n = TryCast(t, NamedTableReference)
                If n IsNot Nothing AndAlso a.Alias Is Nothing AndAlso n.SchemaObject.BaseIdentifier.Value.Equals(name, StringComparison.OrdinalIgnoreCase) Then Return True
        End Select
        Return False
    End Function

    Private Function UpdateStmt(s As UpdateStatement) As String
        Dim sp = s.UpdateSpecification
        _updateTarget = sp.Target
        If sp.FromClause Is Nothing Then
            PushScope(New TableReference() {sp.Target})
            Dim sets = String.Join(", ", sp.SetClauses.Select(Function(c) SetClause(c, Nothing)))
            Dim r0 = "UPDATE " & Rx(sp.Target) & " SET " & sets & If(sp.WhereClause IsNot Nothing, " " & Rx(sp.WhereClause), "") & TopLimit(sp.TopRowFilter)
            PopScope()
            Return r0
        End If
        Dim refs = sp.FromClause.TableReferences.ToList()
        Dim tname = TargetInFrom(refs, sp.Target)
        Dim tables = refs.Select(Function(t) Rx(t)).ToList()
        PushScope(refs)
        If tname Is Nothing Then
            tname = TargetName(sp.Target)
            tables.Insert(0, Rx(sp.Target))
        End If
        Dim sets2 = String.Join(", ", sp.SetClauses.Select(Function(c) SetClause(c, tname)))
        Dim r = "UPDATE " & String.Join(", ", tables) & " SET " & sets2 & If(sp.WhereClause IsNot Nothing, " " & Rx(sp.WhereClause), "")
        PopScope()
        Return r
    End Function

    Private Function SetClause(c As SetClause, qualifier As String) As String
        Dim a = TryCast(c, AssignmentSetClause)
        If a Is Nothing Then Return RenderDefault(c)
        Dim col As String
        If a.Column Is Nothing Then
            ' SET @v = expr inside UPDATE
            Return "@" & VarName(a.Variable.Name) & " = " & Rx(a.NewValue)
        End If
        Dim ids = a.Column.MultiPartIdentifier.Identifiers
        If ids.Count = 1 AndAlso qualifier IsNot Nothing Then
            col = Qt(qualifier) & "." & Qt(ids(0).Value)
        Else
            col = Rx(a.Column)
        End If
        Dim v = ValueFor(_updateTarget, a.Column, a.NewValue)
        Select Case a.AssignmentKind
            Case AssignmentKind.AddEquals : v = If(KindOf(a.NewValue) = "S"c, "CONCAT(" & col & ", " & v & ")", col & " + (" & v & ")")
            Case AssignmentKind.SubtractEquals : v = col & " - (" & v & ")"
            Case AssignmentKind.MultiplyEquals : v = col & " * (" & v & ")"
            Case AssignmentKind.DivideEquals : v = col & " / (" & v & ")"
        End Select
        If a.Variable IsNot Nothing Then
            ' SET @v = col = expr
            Return col & " = (@" & VarName(a.Variable.Name) & " := " & v & ")"
        End If
        Return col & " = " & v
    End Function

    Private Function DeleteStmt(s As DeleteStatement) As String
        Dim sp = s.DeleteSpecification
        If sp.FromClause Is Nothing Then
            PushScope(New TableReference() {sp.Target})
            Dim r0 = "DELETE FROM " & Rx(sp.Target) & If(sp.WhereClause IsNot Nothing, " " & Rx(sp.WhereClause), "") & TopLimit(sp.TopRowFilter)
            PopScope()
            Return r0
        End If
        Dim refs = sp.FromClause.TableReferences.ToList()
        Dim tname = TargetInFrom(refs, sp.Target)
        Dim tables = refs.Select(Function(t) Rx(t)).ToList()
        PushScope(refs)
        Dim target As String
        If tname IsNot Nothing Then
            target = Qt(tname)
        Else
            tname = TargetName(sp.Target)
            tables.Insert(0, Rx(sp.Target))
            target = If(tname Is Nothing, Rx(sp.Target), Qt(tname))
        End If
        Dim r = "DELETE " & target & " FROM " & String.Join(", ", tables) & If(sp.WhereClause IsNot Nothing, " " & Rx(sp.WhereClause), "")
        PopScope()
        Return r
    End Function

    Private Function TopLimit(t As TopRowFilter) As String
        If t Is Nothing Then Return ""
        Return " LIMIT " & Rx(t.Expression)
    End Function

    ' ================= DDL =================
    Private Function CreateTable(ct As CreateTableStatement) As String
        Dim def = ct.Definition
        Dim lines As New List(Of String)
        Dim pkCols As New List(Of String)
        Dim identityCol As String = Nothing
        Dim identitySeed As String = Nothing
        For Each tc In def.TableConstraints
            Dim u = TryCast(tc, UniqueConstraintDefinition)
            If u IsNot Nothing AndAlso u.IsPrimaryKey Then pkCols.AddRange(u.Columns.Select(Function(c) ColName(c.Column)))
        Next
        Dim colTypes As New List(Of (Line As String, Bytes As Integer, Idx As Integer))
        For Each cd In def.ColumnDefinitions
            Dim name = Qt(cd.ColumnIdentifier.Value)
            Dim line As String
            If cd.ComputedColumnExpression IsNot Nothing Then
                Dim k = KindOf(cd.ComputedColumnExpression)
                line = name & " " & If(k = "S"c, "VARCHAR(1000)", If(k = "D"c, "DATETIME(3)", "DOUBLE")) & " AS (" & Rx(cd.ComputedColumnExpression) & ") VIRTUAL"
                lines.Add(line)
                Continue For
            End If
            line = name & " " & DdlType(cd.DataType, True)
            Dim notNull = False
            Dim inlinePk = False
            ' Only NULL, NOT NULL and PRIMARY KEY are taken from a column's own constraints; an
            ' inline UNIQUE, CHECK or FOREIGN KEY is dropped, whereas SQL Server enforces it.
            For Each c In cd.Constraints
                If TypeOf c Is NullableConstraintDefinition Then notNull = Not CType(c, NullableConstraintDefinition).Nullable
                Dim u = TryCast(c, UniqueConstraintDefinition)
                If u IsNot Nothing AndAlso u.IsPrimaryKey Then inlinePk = True : notNull = True
            Next
            If inlinePk Then pkCols.Add(name)
            If cd.IdentityOptions IsNot Nothing Then
                identityCol = name
                notNull = True
                ' Only the identity seed is kept; an increment other than 1 is ignored, so
                ' IDENTITY(1, 5) numbers 1, 2, 3 here instead of 1, 6, 11.
                If cd.IdentityOptions.IdentitySeed IsNot Nothing Then identitySeed = Rx(cd.IdentityOptions.IdentitySeed)
            End If
            line &= If(notNull, " NOT NULL", " NULL")
            If cd.IdentityOptions IsNot Nothing Then line &= " AUTO_INCREMENT"
            If cd.DefaultConstraint IsNot Nothing Then line &= " DEFAULT " & DefaultExpr(cd.DefaultConstraint.Expression)
            lines.Add(line)
        Next
        ' MariaDB's row size limit: long VARCHARs become TEXT when the row would be too large
        Dim sizes = lines.Select(Function(l) RowBytes(l)).ToList()
        While sizes.Sum() > 60000
            Dim mx = sizes.IndexOf(sizes.Max())
            lines(mx) = Regex.Replace(lines(mx), "\bVARCHAR\(\d+\)", "MEDIUMTEXT")
            sizes(mx) = 12
        End While
        If pkCols.Count > 0 Then lines.Add("PRIMARY KEY (" & String.Join(", ", pkCols) & ")")
        If identityCol IsNot Nothing AndAlso (pkCols.Count = 0 OrElse pkCols(0) <> identityCol) Then lines.Add("KEY (" & identityCol & ")")
        ' Only unique and primary-key table constraints are written; CHECK and FOREIGN KEY table
        ' constraints are dropped, whereas SQL Server enforces them.
        For Each tc In def.TableConstraints
            Dim u = TryCast(tc, UniqueConstraintDefinition)
            If u IsNot Nothing AndAlso Not u.IsPrimaryKey Then lines.Add("UNIQUE KEY (" & String.Join(", ", u.Columns.Select(Function(c) ColName(c.Column))) & ")")
        Next
        ' Any name starting with # becomes a MariaDB temporary table, so a ## global temporary
        ' table is private to its session here, whereas SQL Server shares it across sessions.
        Dim isTempTable = ct.SchemaObjectName.BaseIdentifier.Value.StartsWith("#")
        Dim sql = "CREATE " & If(isTempTable, "TEMPORARY ", "") & "TABLE " & ObjName(ct.SchemaObjectName) & " (" & vbLf & "  " & String.Join("," & vbLf & "  ", lines) & vbLf & ")"
        If identitySeed IsNot Nothing AndAlso identitySeed <> "1" Then sql &= " AUTO_INCREMENT=" & identitySeed
        Return sql
    End Function

    Private Shared Function RowBytes(line As String) As Integer
        Dim m = Regex.Match(line, "\b(VAR)?CHAR\((\d+)\)( CHARACTER SET utf8mb4)?")
        If Not m.Success Then Return 8
        Return CInt(m.Groups(2).Value) * If(m.Groups(3).Success, 4, 1) + 2
    End Function

    Private Function DefaultExpr(e As ScalarExpression) As String
        Dim x = e
        While TypeOf x Is ParenthesisExpression : x = CType(x, ParenthesisExpression).Expression : End While
        Dim f = TryCast(x, FunctionCall)
        If f IsNot Nothing AndAlso (f.FunctionName.Value.Equals("getdate", StringComparison.OrdinalIgnoreCase) OrElse f.FunctionName.Value.Equals("sysdatetime", StringComparison.OrdinalIgnoreCase)) Then Return "CURRENT_TIMESTAMP(3)"
        If TypeOf x Is Literal Then Return Rx(x)
        Return "(" & Rx(x) & ")"
    End Function

    Private Function AlterTableAdd(st As AlterTableAddTableElementStatement) As String
        Dim tbl = ObjName(st.SchemaObjectName)
        Dim parts As New List(Of String)
        For Each tc In st.Definition.TableConstraints
            Select Case True
                Case TypeOf tc Is UniqueConstraintDefinition
                    Dim u = CType(tc, UniqueConstraintDefinition)
                    parts.Add("ALTER TABLE " & tbl & " ADD " & If(u.IsPrimaryKey, "PRIMARY KEY", "UNIQUE KEY") & " (" & String.Join(", ", u.Columns.Select(Function(c) ColName(c.Column))) & ")")
                Case TypeOf tc Is DefaultConstraintDefinition
                    Dim d = CType(tc, DefaultConstraintDefinition)
                    parts.Add("ALTER TABLE " & tbl & " ALTER COLUMN " & Qt(d.Column.Value) & " SET DEFAULT " & DefaultExpr(d.Expression))
            End Select
        Next
        If st.Definition.ColumnDefinitions.Count > 0 Then
            Dim fake As New CreateTableStatement() With {.SchemaObjectName = st.SchemaObjectName, .Definition = New TableDefinition()}
            For Each c In st.Definition.ColumnDefinitions : fake.Definition.ColumnDefinitions.Add(c) : Next
            Dim ctSql = CreateTable(fake)
            Dim inner = ctSql.Substring(ctSql.IndexOf("(") + 1).Trim()
            inner = inner.Substring(0, inner.LastIndexOf(")"))
            For Each l In inner.Split(New String() {"," & vbLf}, StringSplitOptions.RemoveEmptyEntries)
                If l.Trim().StartsWith("PRIMARY KEY") OrElse l.Trim().StartsWith("KEY (") Then Continue For
                parts.Add("ALTER TABLE " & tbl & " ADD COLUMN " & l.Trim())
            Next
        End If
        Return String.Join(";" & vbLf, parts)
    End Function

    Private Function CreateFunction(cf As FunctionStatementBody) As String
        Dim rt = TryCast(cf.ReturnType, SelectFunctionReturnType)
        ' Only inline table-valued functions are accepted; scalar and multi-statement functions
        ' are rejected, whereas SQL Server creates them.
        If rt Is Nothing Then Throw New TranslateException(50000, "Only inline table-valued functions are supported by the stand-in")
        Dim text = TokensText(cf, cf.FirstTokenIndex, cf.LastTokenIndex)
        text = Regex.Replace(text, "^\s*ALTER\s", "CREATE ", RegexOptions.IgnoreCase)
        Dim db = If(cf.Name.DatabaseIdentifier IsNot Nothing, Qt(_schema.MapDatabase(cf.Name.DatabaseIdentifier.Value)) & ".", "")
        Return "CREATE TABLE IF NOT EXISTS " & db & "`__standin_tvf` (name VARCHAR(128) NOT NULL PRIMARY KEY, body LONGTEXT) CHARACTER SET utf8mb4;" & vbLf &
            "REPLACE INTO " & db & "`__standin_tvf` (name, body) VALUES (" & StrLit(cf.Name.BaseIdentifier.Value) & ", " & StrLitRaw(text) & ")"
    End Function

    Private Shared Function TokensText(f As TSqlFragment, first As Integer, last As Integer) As String
        Dim sb As New StringBuilder()
        For i = first To last : sb.Append(f.ScriptTokenStream(i).Text) : Next
        Return sb.ToString()
    End Function

    ' ================= types =================
    Private Shared Function TypeOpt(dt As DataTypeReference) As String
        Dim s = TryCast(dt, SqlDataTypeReference)
        If s IsNot Nothing Then Return s.SqlDataTypeOption.ToString().ToLowerInvariant()
        Return dt.Name.BaseIdentifier.Value.ToLowerInvariant()
    End Function

    Private Shared Function TypeParams(dt As DataTypeReference) As List(Of String)
        Dim s = TryCast(dt, ParameterizedDataTypeReference)
        If s Is Nothing Then Return New List(Of String)
        Return s.Parameters.Select(Function(p) If(TypeOf p Is MaxLiteral, "max", p.Value)).ToList()
    End Function

    Public Shared Function DdlType(dt As DataTypeReference, forTable As Boolean) As String
        Dim t = TypeOpt(dt)
        Dim ps = TypeParams(dt)
        Dim n = If(ps.Count > 0, ps(0), Nothing)
        Select Case t
            Case "int", "integer" : Return "INT"
            Case "bigint" : Return "BIGINT"
            Case "smallint" : Return "SMALLINT"
            Case "tinyint" : Return "TINYINT UNSIGNED"
            Case "bit" : Return "TINYINT(1)"
            Case "float" : Return If(n IsNot Nothing AndAlso CInt(n) <= 24, "FLOAT", "DOUBLE")
            Case "real" : Return "FLOAT"
            Case "decimal", "numeric", "dec"
                Return "DECIMAL(" & If(n, "18") & "," & If(ps.Count > 1, ps(1), "0") & ")"
            Case "money" : Return "DECIMAL(19,4)"
            Case "smallmoney" : Return "DECIMAL(10,4)"
            Case "char", "nchar"
                Dim cs = If(t = "nchar", " CHARACTER SET utf8mb4", "")
                If n Is Nothing Then n = "1"
                ' MariaDB returns CHAR values without trailing blanks, and above 255 the column is
                ' VARCHAR, whereas SQL Server returns char values padded to their declared length.
                Return If(CInt(n) > 255, "VARCHAR(" & n & ")", "CHAR(" & n & ")") & cs
            Case "varchar", "nvarchar", "sysname"
                Dim cs = If(t <> "varchar", " CHARACTER SET utf8mb4", "")
                If t = "sysname" Then n = "128"
                If n = "max" Then Return "LONGTEXT" & cs
                If n Is Nothing Then n = If(forTable, "1", "30")
                Return "VARCHAR(" & n & ")" & cs
            Case "text" : Return "LONGTEXT"
            Case "ntext", "xml" : Return "LONGTEXT CHARACTER SET utf8mb4"
            Case "datetime" : Return "DATETIME(3)"
            Case "smalldatetime" : Return "DATETIME"
            ' DATETIME(6) keeps no offset, so a datetimeoffset column loses its time zone, whereas
            ' SQL Server stores it.
            Case "datetime2", "datetimeoffset" : Return "DATETIME(6)"
            Case "date" : Return "DATE"
            Case "time" : Return "TIME(3)"
            Case "binary" : Return "BINARY(" & If(n, "1") & ")"
            Case "varbinary" : Return If(n Is Nothing OrElse n = "max", "LONGBLOB", "VARBINARY(" & n & ")")
            Case "image" : Return "LONGBLOB"
            ' Stored as text, GUIDs compare and sort as strings, whereas SQL Server orders
            ' uniqueidentifier values by its own byte-group order.
            Case "uniqueidentifier" : Return "CHAR(36)"
            ' A rowversion column here is a plain BINARY(8) that nothing fills or bumps on update,
            ' whereas SQL Server maintains it and forbids writing to it.
            Case "timestamp", "rowversion" : Return "BINARY(8)"
        End Select
        ' Any type not listed, user-defined alias types included, becomes VARCHAR(255), whereas
        ' SQL Server uses the type's own definition.
        Return "VARCHAR(255)"
    End Function

    Private Shared Function TypeKind(dt As DataTypeReference) As Char
        If dt Is Nothing Then Return "?"c
        Dim t = TypeOpt(dt)
        Select Case t
            Case "char", "nchar", "varchar", "nvarchar", "text", "ntext", "sysname", "xml", "uniqueidentifier" : Return "S"c
            Case "datetime", "smalldatetime", "datetime2", "date", "time", "datetimeoffset" : Return "D"c
            Case "binary", "varbinary", "image" : Return "B"c
        End Select
        Return "N"c
    End Function

    Private Function CastTo(x As String, dt As DataTypeReference) As String
        Dim t = TypeOpt(dt)
        Dim ps = TypeParams(dt)
        Dim n = If(ps.Count > 0, ps(0), Nothing)
        Select Case t
            Case "int", "bigint", "smallint", "tinyint", "integer"
                Return "CAST(TRUNCATE(" & x & ", 0) AS SIGNED)"
            Case "bit" : Return "(CAST(" & x & " AS SIGNED) <> 0)"
            Case "decimal", "numeric", "dec"
                Return "CAST(" & x & " AS DECIMAL(" & If(n, "18") & "," & If(ps.Count > 1, ps(1), "0") & "))"
            Case "money", "smallmoney" : Return "CAST(" & x & " AS DECIMAL(19,4))"
            Case "float", "real" : Return "CAST(" & x & " AS DOUBLE)"
            Case "char", "nchar"
                If n Is Nothing Then n = "30"
                Return "RPAD(CAST(" & x & " AS CHAR(" & n & ")), " & n & ", ' ')"
            Case "varchar", "nvarchar", "sysname", "text", "ntext"
                If n Is Nothing Then n = "30"
                If n = "max" OrElse t.Contains("text") Then Return "CAST(" & x & " AS CHAR)"
                Return "CAST(" & x & " AS CHAR(" & n & "))"
            Case "datetime", "smalldatetime", "datetime2", "datetimeoffset" : Return "CAST(" & x & " AS DATETIME(3))"
            Case "date" : Return "CAST(" & x & " AS DATE)"
            Case "time" : Return "CAST(" & x & " AS TIME)"
            Case "binary", "varbinary", "image" : Return "CAST(" & x & " AS BINARY)"
            Case "uniqueidentifier" : Return "CAST(" & x & " AS CHAR(36))"
        End Select
        Return x
    End Function

    Private Shared ReadOnly DateStyles As New Dictionary(Of Integer, String) From {
        {0, "%b %e %Y %l:%i%p"}, {100, "%b %e %Y %l:%i%p"}, {1, "%m/%d/%y"}, {101, "%m/%d/%Y"}, {2, "%y.%m.%d"}, {102, "%Y.%m.%d"},
        {3, "%d/%m/%y"}, {103, "%d/%m/%Y"}, {4, "%d.%m.%y"}, {104, "%d.%m.%Y"}, {5, "%d-%m-%y"}, {105, "%d-%m-%Y"},
        {6, "%d %b %y"}, {106, "%d %b %Y"}, {7, "%b %d, %y"}, {107, "%b %d, %Y"}, {8, "%H:%i:%s"}, {108, "%H:%i:%s"},
        {10, "%m-%d-%y"}, {110, "%m-%d-%Y"}, {11, "%y/%m/%d"}, {111, "%Y/%m/%d"}, {12, "%y%m%d"}, {112, "%Y%m%d"},
        {14, "%H:%i:%s:%f"}, {114, "%H:%i:%s:%f"}, {20, "%Y-%m-%d %H:%i:%s"}, {120, "%Y-%m-%d %H:%i:%s"},
        {21, "%Y-%m-%d %H:%i:%s.%f"}, {121, "%Y-%m-%d %H:%i:%s.%f"}, {23, "%Y-%m-%d"}, {126, "%Y-%m-%dT%H:%i:%s.%f"}}

    Private Function ConvertCallSql(c As ConvertCall) As String
        Dim x = Rx(c.Parameter)
        If c.Style Is Nothing Then Return CastTo(x, c.DataType)
        Dim style As Integer
        ' A style not in DateStyles is ignored and the value is cast plainly, so for example money
        ' style 1 gets no thousands separators, whereas SQL Server applies the style or rejects
        ' it.
        If Not Integer.TryParse(Rx(c.Style).Trim("("c, ")"c, " "c), style) OrElse Not DateStyles.ContainsKey(style) Then Return CastTo(x, c.DataType)
        Dim fmt = DateStyles(style)
        Dim k = TypeKind(c.DataType)
        If k = "S"c Then
            Dim ps = TypeParams(c.DataType)
            Dim n = If(ps.Count > 0, ps(0), "30")
            Dim s = "DATE_FORMAT(" & x & ", '" & fmt & "')"
            If style = 121 OrElse style = 21 Then s = "LEFT(" & s & ", 23)"
            If style = 126 Then s = "LEFT(" & s & ", 23)"
            If n <> "max" Then s = "LEFT(" & s & ", " & n & ")"
            Return s
        ElseIf k = "D"c AndAlso KindOf(c.Parameter) = "S"c Then
            ' A literal already rewritten as 'yyyy-MM-dd HH:mm:ss' (day-first or yyyyMMdd) needs no style.
            Dim lit = TryCast(c.Parameter, StringLiteral)
            If lit IsNot Nothing AndAlso NormalizeDate(lit.Value) <> lit.Value Then Return CastTo(x, c.DataType)
            Return "STR_TO_DATE(" & x & ", '" & fmt & "')"
        End If
        Return CastTo(x, c.DataType)
    End Function

    ' ================= expression kinds =================
    Private Sub PushScope(refs As IEnumerable(Of TableReference))
        Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each t In refs : AddScope(d, t) : Next
        _scopes.Add(d)
    End Sub

    Private Sub PopScope()
        _scopes.RemoveAt(_scopes.Count - 1)
    End Sub

    Private Sub AddScope(d As Dictionary(Of String, String), t As TableReference)
        Select Case True
            Case TypeOf t Is JoinTableReference
                AddScope(d, CType(t, JoinTableReference).FirstTableReference)
                AddScope(d, CType(t, JoinTableReference).SecondTableReference)
            Case TypeOf t Is JoinParenthesisTableReference
                AddScope(d, CType(t, JoinParenthesisTableReference).Join)
            Case TypeOf t Is NamedTableReference
                Dim n = CType(t, NamedTableReference)
                Dim db = If(n.SchemaObject.DatabaseIdentifier IsNot Nothing AndAlso n.SchemaObject.DatabaseIdentifier.Value <> "", _schema.MapDatabase(n.SchemaObject.DatabaseIdentifier.Value), _db)
                Dim full = db & "." & n.SchemaObject.BaseIdentifier.Value
                d(If(n.Alias IsNot Nothing, n.Alias.Value, n.SchemaObject.BaseIdentifier.Value)) = full
        End Select
    End Sub

    Private Function KindOfColumn(c As ColumnReferenceExpression) As Char
        If c.ColumnType <> ColumnType.Regular OrElse c.MultiPartIdentifier Is Nothing Then Return "?"c
        Dim ids = c.MultiPartIdentifier.Identifiers
        Dim col = ids(ids.Count - 1).Value
        If ids.Count >= 2 Then
            Dim q = ids(ids.Count - 2).Value
            For i = _scopes.Count - 1 To 0 Step -1
                Dim full As String = Nothing
                If _scopes(i).TryGetValue(q, full) Then
                    Dim dot = full.IndexOf("."c)
                    Dim k = _schema.ColumnKind(full.Substring(0, dot), full.Substring(dot + 1), col)
                    If k <> ChrW(0) Then Return k
                    Return _schema.AnyColumnKind(col)
                End If
            Next
        Else
            For i = _scopes.Count - 1 To 0 Step -1
                For Each full In _scopes(i).Values
                    Dim dot = full.IndexOf("."c)
                    Dim k = _schema.ColumnKind(full.Substring(0, dot), full.Substring(dot + 1), col)
                    If k <> ChrW(0) AndAlso k <> "?"c Then Return k
                Next
            Next
        End If
        Return _schema.AnyColumnKind(col)
    End Function

    Private Function KindOfVar(name As String) As Char
        Dim dt As DataTypeReference = Nothing
        If _varTypes.TryGetValue(name, dt) Then Return TypeKind(dt)
        Dim k As Char
        If _paramKinds.TryGetValue(name, k) Then Return k
        Dim lit As String = Nothing
        If _params.TryGetValue(name, lit) Then Return If(lit.StartsWith("'"), "S"c, "N"c)
        Return "?"c
    End Function

    Private Shared ReadOnly StringFuncs As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "str", "ltrim", "rtrim", "upper", "lower", "substring", "left", "right", "replace", "replicate", "space", "char", "nchar",
        "concat", "reverse", "stuff", "newid", "datename", "format", "quotename", "error_message", "trim", "db_name", "host_name", "user_name", "suser_sname"}
    Private Shared ReadOnly NumFuncs As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "len", "datalength", "count", "count_big", "sum", "avg", "datediff", "datepart", "round", "abs", "ceiling", "floor", "charindex",
        "patindex", "year", "month", "day", "power", "sqrt", "square", "isnumeric", "isdate", "ascii", "unicode", "sign", "error_number", "row_number", "rank", "scope_identity"}

    Private Function KindOf(e As ScalarExpression) As Char
        Select Case True
            Case e Is Nothing : Return "?"c
            Case TypeOf e Is StringLiteral : Return "S"c
            Case TypeOf e Is IntegerLiteral, TypeOf e Is NumericLiteral, TypeOf e Is RealLiteral, TypeOf e Is MoneyLiteral : Return "N"c
            Case TypeOf e Is ColumnReferenceExpression : Return KindOfColumn(CType(e, ColumnReferenceExpression))
            Case TypeOf e Is VariableReference : Return KindOfVar(CType(e, VariableReference).Name)
            Case TypeOf e Is ParenthesisExpression : Return KindOf(CType(e, ParenthesisExpression).Expression)
            Case TypeOf e Is CastCall : Return TypeKind(CType(e, CastCall).DataType)
            Case TypeOf e Is ConvertCall : Return TypeKind(CType(e, ConvertCall).DataType)
            Case TypeOf e Is UnaryExpression : Return "N"c
            Case TypeOf e Is ScalarSubquery
                Dim q = TryCast(CType(e, ScalarSubquery).QueryExpression, QuerySpecification)
                If q IsNot Nothing AndAlso q.SelectElements.Count > 0 AndAlso TypeOf q.SelectElements(0) Is SelectScalarExpression Then
                    If q.FromClause IsNot Nothing Then PushScope(q.FromClause.TableReferences)
                    Dim k = KindOf(CType(q.SelectElements(0), SelectScalarExpression).Expression)
                    If q.FromClause IsNot Nothing Then PopScope()
                    Return k
                End If
                Return "?"c
            Case TypeOf e Is SearchedCaseExpression
                Dim c = CType(e, SearchedCaseExpression)
                For Each w In c.WhenClauses
                    Dim k = KindOf(w.ThenExpression)
                    If k <> "?"c Then Return k
                Next
                Return KindOf(c.ElseExpression)
            Case TypeOf e Is SimpleCaseExpression
                Dim c = CType(e, SimpleCaseExpression)
                For Each w In c.WhenClauses
                    Dim k = KindOf(w.ThenExpression)
                    If k <> "?"c Then Return k
                Next
                Return KindOf(c.ElseExpression)
            Case TypeOf e Is CoalesceExpression
                For Each x In CType(e, CoalesceExpression).Expressions
                    Dim k = KindOf(x)
                    If k <> "?"c Then Return k
                Next
                Return "?"c
            Case TypeOf e Is BinaryExpression
                Dim b = CType(e, BinaryExpression)
                Dim k1 = KindOf(b.FirstExpression), k2 = KindOf(b.SecondExpression)
                If b.BinaryExpressionType = BinaryExpressionType.Add Then
                    If k1 = "S"c OrElse k2 = "S"c Then Return "S"c
                    If k1 = "D"c OrElse k2 = "D"c Then Return "D"c
                End If
                If b.BinaryExpressionType = BinaryExpressionType.Subtract AndAlso k1 = "D"c AndAlso k2 <> "D"c Then Return "D"c
                Return "N"c
            Case TypeOf e Is FunctionCall
                Dim f = CType(e, FunctionCall)
                Dim n = f.FunctionName.Value
                If StringFuncs.Contains(n) Then Return "S"c
                If NumFuncs.Contains(n) Then Return "N"c
                Select Case n.ToLowerInvariant()
                    Case "getdate", "dateadd", "sysdatetime", "getutcdate" : Return "D"c
                    Case "isnull", "max", "min", "coalesce", "nullif"
                        For Each p In f.Parameters
                            Dim k = KindOf(p)
                            If k <> "?"c Then Return k
                        Next
                End Select
                Return "?"c
            Case TypeOf e Is GlobalVariableExpression : Return "N"c
            Case TypeOf e Is IIfCall
                Dim i = CType(e, IIfCall)
                Dim k = KindOf(i.ThenExpression)
                Return If(k <> "?"c, k, KindOf(i.ElseExpression))
        End Select
        Return "?"c
    End Function

    ' ================= rendering =================
    Public Shared Function Qt(name As String) As String
        Return "`" & name.Replace("`", "``") & "`"
    End Function

    Private Shared Function VarName(v As String) As String
        Return v.TrimStart("@"c)
    End Function

    Private Function ObjName(o As SchemaObjectName) As String
        Dim b = o.BaseIdentifier.Value
        If b.StartsWith("#") Then Return Qt(b)
        If o.DatabaseIdentifier IsNot Nothing AndAlso o.DatabaseIdentifier.Value <> "" Then
            Return Qt(_schema.MapDatabase(o.DatabaseIdentifier.Value)) & "." & Qt(b)
        End If
        Return Qt(b)
    End Function

    Private Shared Function ColName(c As ColumnReferenceExpression) As String
        Dim ids = c.MultiPartIdentifier.Identifiers
        Return Qt(ids(ids.Count - 1).Value)
    End Function

    Private Function TableRefName(t As TableReference) As String
        Dim n = TryCast(t, NamedTableReference)
        If n IsNot Nothing Then Return ObjName(n.SchemaObject)
        Return Rx(t)
    End Function

    Private Shared ReadOnly ReYmdTime As New Regex("^(\d{4})(\d{2})(\d{2})[ T](\d{1,2}):(\d{1,2})(?::(\d{1,2})(\.\d+)?)?$")
    Private Shared ReadOnly ReDmy As New Regex("^(\d{1,2})/(\d{1,2})/(\d{4})(?:\s+(\d{1,2}):(\d{1,2})(?::(\d{1,2}))?(?:\s*([aApP])\.?\s*[mM]\.?)?)?$")

    Public Shared Function NormalizeDate(v As String) As String
        Dim m = ReYmdTime.Match(v)
        If m.Success Then
            Dim mo = CInt(m.Groups(2).Value), d = CInt(m.Groups(3).Value)
            If mo >= 1 AndAlso mo <= 12 AndAlso d >= 1 AndAlso d <= 31 Then
                Return String.Format("{0}-{1}-{2} {3:00}:{4:00}:{5:00}{6}", m.Groups(1).Value, m.Groups(2).Value, m.Groups(3).Value,
                    CInt(m.Groups(4).Value), CInt(m.Groups(5).Value), If(m.Groups(6).Success, CInt(m.Groups(6).Value), 0), m.Groups(7).Value)
            End If
        End If
        m = ReDmy.Match(v)
        If m.Success Then
            Dim d = CInt(m.Groups(1).Value), mo = CInt(m.Groups(2).Value)
            ' A d/m/yyyy literal is read day first, so '01/02/2020' becomes 2020-02-01, whereas
            ' SQL Server under us_english reads it month first, as January 2.
            If mo >= 1 AndAlso mo <= 12 AndAlso d >= 1 AndAlso d <= 31 Then
                Dim h = If(m.Groups(4).Success, CInt(m.Groups(4).Value), 0)
                If m.Groups(7).Success Then
                    Dim pm = m.Groups(7).Value.ToLowerInvariant() = "p"
                    If pm AndAlso h < 12 Then h += 12
                    If Not pm AndAlso h = 12 Then h = 0
                End If
                Return String.Format("{0}-{1:00}-{2:00} {3:00}:{4:00}:{5:00}", m.Groups(3).Value, mo, d, h,
                    If(m.Groups(5).Success, CInt(m.Groups(5).Value), 0), If(m.Groups(6).Success, CInt(m.Groups(6).Value), 0))
            End If
        End If
        Return v
    End Function

    Public Shared Function StrLit(v As String) As String
        Return StrLitRaw(NormalizeDate(v))
    End Function

    Public Shared Function StrLitRaw(v As String) As String
        Return "'" & v.Replace("'", "''") & "'"
    End Function

    Private Shared ReadOnly PropCache As New ConcurrentDictionary(Of Type, PropertyInfo())

    Private Shared Function Children(f As TSqlFragment) As List(Of TSqlFragment)
        Dim props = PropCache.GetOrAdd(f.GetType(), Function(t) t.GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(
            Function(p) p.GetIndexParameters().Length = 0 AndAlso p.Name <> "ScriptTokenStream" AndAlso
                (GetType(TSqlFragment).IsAssignableFrom(p.PropertyType) OrElse
                 (p.PropertyType.IsGenericType AndAlso p.PropertyType.GetGenericArguments().Length = 1 AndAlso GetType(TSqlFragment).IsAssignableFrom(p.PropertyType.GetGenericArguments()(0))))).ToArray())
        Dim list As New List(Of TSqlFragment)
        For Each p In props
            Dim v = p.GetValue(f)
            If v Is Nothing Then Continue For
            If TypeOf v Is TSqlFragment Then
                list.Add(CType(v, TSqlFragment))
            ElseIf TypeOf v Is IEnumerable Then
                For Each x In CType(v, IEnumerable)
                    If TypeOf x Is TSqlFragment Then list.Add(CType(x, TSqlFragment))
                Next
            End If
        Next
        Dim sorted = list.Where(Function(c) c.FirstTokenIndex >= 0 AndAlso c.LastTokenIndex >= c.FirstTokenIndex).OrderBy(Function(c) c.FirstTokenIndex).ThenByDescending(Function(c) c.LastTokenIndex).ToList()
        Dim result As New List(Of TSqlFragment)
        Dim lastEnd = -1
        For Each c In sorted
            If c.FirstTokenIndex > lastEnd Then result.Add(c) : lastEnd = c.LastTokenIndex
        Next
        Return result
    End Function

    Private Function Tok(t As TSqlParserToken) As String
        Select Case t.TokenType
            Case TSqlTokenType.SingleLineComment : Return vbLf
            Case TSqlTokenType.MultilineComment : Return " "
            Case TSqlTokenType.QuotedIdentifier
                Return Qt(t.Text.Substring(1, t.Text.Length - 2).Replace("]]", "]"))
            Case TSqlTokenType.AsciiStringLiteral, TSqlTokenType.UnicodeStringLiteral
                Dim s = t.Text
                If s.StartsWith("N") OrElse s.StartsWith("n") Then s = s.Substring(1)
                Return StrLit(s.Substring(1, s.Length - 2).Replace("''", "'"))
            Case TSqlTokenType.Variable : Return VarSql(t.Text)
        End Select
        Return t.Text
    End Function

    Private Shared Function IsWordChar(c As Char) As Boolean
        Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "`"c OrElse c = "@"c OrElse c = "#"c OrElse c = "'"c
    End Function

    ' Appends, keeping a blank between two words that the source wrote glued ("0AND", "2and").
    Private Shared Sub Put(sb As StringBuilder, text As String)
        If text.Length = 0 Then Return
        If sb.Length > 0 AndAlso IsWordChar(sb(sb.Length - 1)) AndAlso IsWordChar(text(0)) Then sb.Append(" "c)
        sb.Append(text)
    End Sub

    Public Function RenderDefault(f As TSqlFragment) As String
        If f Is Nothing Then Return ""
        Dim toks = f.ScriptTokenStream
        Dim sb As New StringBuilder()
        Dim pos = f.FirstTokenIndex
        For Each c In Children(f)
            If c.FirstTokenIndex < pos Then Continue For
            For i = pos To c.FirstTokenIndex - 1 : Put(sb, Tok(toks(i))) : Next
            If TypeOf c Is ExistsPredicate Then
                ' ScriptDom sometimes leaves the EXISTS keyword outside the predicate's tokens
                Dim t = sb.ToString().TrimEnd()
                If t.EndsWith("EXISTS", StringComparison.OrdinalIgnoreCase) Then sb.Length = t.Length - 6
            End If
            Put(sb, Rx(c))
            pos = c.LastTokenIndex + 1
        Next
        For i = pos To f.LastTokenIndex : Put(sb, Tok(toks(i))) : Next
        Return sb.ToString()
    End Function

    Private Function VarSql(name As String) As String
        For Each d In _subst
            Dim v As String = Nothing
            If d.TryGetValue(name, v) Then Return v
        Next
        Dim lit As String = Nothing
        If _params.TryGetValue(name, lit) Then Return lit
        Return "@" & VarName(name)
    End Function

    ' Renders any fragment.
    Public Function Rx(f As TSqlFragment) As String
        If f Is Nothing Then Return ""
        If _havingGroups IsNot Nothing AndAlso _havingGroups.Count > 0 AndAlso TypeOf f Is ScalarExpression AndAlso _havingGroups.Contains(SourceText(f)) Then
            Dim before = _havingGroups
            _havingGroups = Nothing
            Try
                Return "MIN(" & Rx(f) & ")"
            Finally
                _havingGroups = before
            End Try
        End If
        Select Case True
            Case TypeOf f Is Identifier : Return Qt(CType(f, Identifier).Value)
            Case TypeOf f Is StringLiteral
                Return StrLit(CType(f, StringLiteral).Value)
            Case TypeOf f Is VariableReference : Return VarSql(CType(f, VariableReference).Name)
            Case TypeOf f Is GlobalVariableExpression
                Select Case CType(f, GlobalVariableExpression).Name.ToUpperInvariant()
                    ' MariaDB's ROW_COUNT() gives -1 after a SELECT, whereas SQL Server's
                    ' @@ROWCOUNT gives the number of rows the SELECT returned.
                    Case "@@ROWCOUNT" : Return "ROW_COUNT()"
                    Case "@@FETCH_STATUS" : Return "@__fs"
                    Case "@@IDENTITY" : Return "LAST_INSERT_ID()"
                    Case "@@ERROR" : Return "IFNULL(@__errno, 0)"
                    ' @@TRANCOUNT is always 0 here, even inside a transaction, whereas SQL Server
                    ' counts the open transactions.
                    Case "@@TRANCOUNT" : Return "0"
                    Case "@@SPID" : Return "CONNECTION_ID()"
                    Case "@@VERSION" : Return "VERSION()"
                    Case "@@SERVERNAME" : Return "'LORSANIX'"
                End Select
                ' Global variables not listed above read as NULL, whereas SQL Server gives their
                ' values.
                Return "NULL"
            Case TypeOf f Is ColumnReferenceExpression : Return ColumnRef(CType(f, ColumnReferenceExpression))
            Case TypeOf f Is SchemaObjectName : Return ObjName(CType(f, SchemaObjectName))
            Case TypeOf f Is NamedTableReference
                Dim n = CType(f, NamedTableReference)
                Return ObjName(n.SchemaObject) & If(n.Alias IsNot Nothing, " AS " & Qt(n.Alias.Value), "")
            Case TypeOf f Is SchemaObjectFunctionTableReference : Return TvfRef(CType(f, SchemaObjectFunctionTableReference))
            Case TypeOf f Is QuerySpecification : Return QuerySpec(CType(f, QuerySpecification))
            Case TypeOf f Is BinaryQueryExpression
                Dim b = CType(f, BinaryQueryExpression)
                Dim op = b.BinaryQueryExpressionType.ToString().ToUpperInvariant() & If(b.All, " ALL", "")
                Return UnionPart(b.FirstQueryExpression) & " " & op & " " & UnionPart(b.SecondQueryExpression) &
                    If(b.OrderByClause IsNot Nothing, " " & UnionOrderBy(b), "")
            Case TypeOf f Is QueryParenthesisExpression
                Return "(" & Rx(CType(f, QueryParenthesisExpression).QueryExpression) & ")"
            Case TypeOf f Is FunctionCall : Return FuncCall(CType(f, FunctionCall))
            Case TypeOf f Is CastCall
                Dim c = CType(f, CastCall)
                Return CastTo(Rx(c.Parameter), c.DataType)
            Case TypeOf f Is TryCastCall
                Dim c = CType(f, TryCastCall)
                Return CastTo(Rx(c.Parameter), c.DataType)
            Case TypeOf f Is ConvertCall : Return ConvertCallSql(CType(f, ConvertCall))
            Case TypeOf f Is TryConvertCall
                Dim c = CType(f, TryConvertCall)
                Return CastTo(Rx(c.Parameter), c.DataType)
            Case TypeOf f Is IIfCall
                Dim c = CType(f, IIfCall)
                Return "IF(" & Rx(c.Predicate) & ", " & Rx(c.ThenExpression) & ", " & Rx(c.ElseExpression) & ")"
            Case TypeOf f Is ParameterlessCall
                Select Case CType(f, ParameterlessCall).ParameterlessCallType
                    Case ParameterlessCallType.CurrentTimestamp : Return "NOW(3)"
                    Case Else : Return "'dbo'"
                End Select
            Case TypeOf f Is BinaryExpression : Return BinExpr(CType(f, BinaryExpression))
            Case TypeOf f Is InPredicate : Return InPred(CType(f, InPredicate))
            Case TypeOf f Is BooleanNotExpression : Return "NOT " & Rx(CType(f, BooleanNotExpression).Expression)
            Case TypeOf f Is ExistsPredicate
                Return "EXISTS (" & Rx(CType(f, ExistsPredicate).Subquery.QueryExpression) & ")"
            Case TypeOf f Is ScalarSubquery : Return "(" & Rx(CType(f, ScalarSubquery).QueryExpression) & ")"
            Case TypeOf f Is SubqueryComparisonPredicate
                Dim s = CType(f, SubqueryComparisonPredicate)
                If HasTop(s.Subquery.QueryExpression) Then
                    _aliasN += 1
                    Dim cmp = RenderDefault(f)
                    Return Rx(s.Expression) & " " & CompOp(s.ComparisonType) & " " & s.SubqueryComparisonPredicateType.ToString().ToUpperInvariant() &
                        " (SELECT * FROM (" & Rx(s.Subquery.QueryExpression) & ") AS __sq" & _aliasN & ")"
                End If
            Case TypeOf f Is IdentifierOrValueExpression
                Return Qt(CType(f, IdentifierOrValueExpression).Value)
            Case TypeOf f Is SqlDataTypeReference, TypeOf f Is UserDataTypeReference
                Return DdlType(CType(f, DataTypeReference), False)
            Case TypeOf f Is SelectStatement : Return SelectStmt(CType(f, SelectStatement))
            Case TypeOf f Is TSqlStatement : Return Stmt(CType(f, TSqlStatement))
        End Select
        Return RenderDefault(f)
    End Function

    Private Shared Function CompOp(t As BooleanComparisonType) As String
        Select Case t
            Case BooleanComparisonType.Equals : Return "="
            Case BooleanComparisonType.NotEqualToBrackets, BooleanComparisonType.NotEqualToExclamation : Return "<>"
            Case BooleanComparisonType.GreaterThan : Return ">"
            Case BooleanComparisonType.LessThan : Return "<"
            Case BooleanComparisonType.GreaterThanOrEqualTo, BooleanComparisonType.NotLessThan : Return ">="
            Case BooleanComparisonType.LessThanOrEqualTo, BooleanComparisonType.NotGreaterThan : Return "<="
        End Select
        Return "="
    End Function

    Private Function ColumnRef(c As ColumnReferenceExpression) As String
        If c.MultiPartIdentifier Is Nothing Then
            If c.ColumnType = ColumnType.Wildcard Then Return "*"
            Return RenderDefault(c)
        End If
        Dim ids = c.MultiPartIdentifier.Identifiers.Select(Function(i) i.Value).ToList()
        ' drop schema parts: db.dbo.table.col -> db.table.col, dbo.table.col -> table.col
        If ids.Count >= 3 Then
            Dim keep As New List(Of String)
            For i = 0 To ids.Count - 1
                If i < ids.Count - 2 AndAlso (ids(i).Equals("dbo", StringComparison.OrdinalIgnoreCase) OrElse ids(i) = "") Then Continue For
                keep.Add(ids(i))
            Next
            If keep.Count = 3 Then keep(0) = _schema.MapDatabase(keep(0))
            ids = keep
        End If
        Dim s = String.Join(".", ids.Select(Function(i) Qt(i)))
        If c.ColumnType = ColumnType.Wildcard Then s &= ".*"
        Return s
    End Function

    ' ORDER BY of a UNION names the first SELECT's output columns: T-SQL also takes A.Col there.
    Private Function UnionOrderBy(b As BinaryQueryExpression) As String
        Dim first As QueryExpression = b
        While TypeOf first Is BinaryQueryExpression OrElse TypeOf first Is QueryParenthesisExpression
            If TypeOf first Is BinaryQueryExpression Then first = CType(first, BinaryQueryExpression).FirstQueryExpression Else first = CType(first, QueryParenthesisExpression).QueryExpression
        End While
        Dim names As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim spec = TryCast(first, QuerySpecification)
        If spec IsNot Nothing Then
            For Each e In spec.SelectElements.OfType(Of SelectScalarExpression)()
                Dim cr = TryCast(e.Expression, ColumnReferenceExpression)
                If cr Is Nothing OrElse cr.MultiPartIdentifier Is Nothing Then Continue For
                Dim key = String.Join(".", cr.MultiPartIdentifier.Identifiers.Select(Function(i) i.Value))
                If Not names.ContainsKey(key) Then names(key) = If(e.ColumnName IsNot Nothing, e.ColumnName.Value, cr.MultiPartIdentifier.Identifiers.Last().Value)
            Next
        End If
        Dim parts As New List(Of String)
        For Each o In b.OrderByClause.OrderByElements
            Dim cr = TryCast(o.Expression, ColumnReferenceExpression)
            Dim x As String
            If cr IsNot Nothing AndAlso cr.MultiPartIdentifier IsNot Nothing AndAlso cr.MultiPartIdentifier.Identifiers.Count > 1 Then
                Dim key = String.Join(".", cr.MultiPartIdentifier.Identifiers.Select(Function(i) i.Value))
                x = Qt(If(names.ContainsKey(key), names(key), cr.MultiPartIdentifier.Identifiers.Last().Value))
            Else
                x = Rx(o.Expression)
            End If
            If o.SortOrder = SortOrder.Descending Then x &= " DESC"
            If o.SortOrder = SortOrder.Ascending Then x &= " ASC"
            parts.Add(x)
        Next
        Return "ORDER BY " & String.Join(", ", parts)
    End Function

    Private Function UnionPart(q As QueryExpression) As String
        Dim s = Rx(q)
        Dim spec = TryCast(q, QuerySpecification)
        If spec IsNot Nothing AndAlso (spec.TopRowFilter IsNot Nothing OrElse spec.OrderByClause IsNot Nothing) Then Return "(" & s & ")"
        Return s
    End Function

    Private Shared Function HasTop(q As QueryExpression) As Boolean
        Dim spec = TryCast(q, QuerySpecification)
        If spec IsNot Nothing Then Return spec.TopRowFilter IsNot Nothing
        Dim p = TryCast(q, QueryParenthesisExpression)
        If p IsNot Nothing Then Return HasTop(p.QueryExpression)
        Dim b = TryCast(q, BinaryQueryExpression)
        If b IsNot Nothing Then Return HasTop(b.FirstQueryExpression) OrElse HasTop(b.SecondQueryExpression)
        Return False
    End Function

    Private Function InPred(p As InPredicate) As String
        If p.Subquery IsNot Nothing AndAlso HasTop(p.Subquery.QueryExpression) Then
            _aliasN += 1
            Return Rx(p.Expression) & If(p.NotDefined, " NOT IN ", " IN ") & "(SELECT * FROM (" & Rx(p.Subquery.QueryExpression) & ") AS __in" & _aliasN & ")"
        End If
        Return RenderDefault(p)
    End Function

    Private Function QuerySpec(q As QuerySpecification) As String
        Dim sb As New StringBuilder("SELECT ")
        If q.FromClause IsNot Nothing Then PushScope(q.FromClause.TableReferences) Else PushScope(New TableReference() {})
        If q.UniqueRowFilter = UniqueRowFilter.Distinct Then sb.Append("DISTINCT ")
        Dim naming = _naming.Contains(q)
        Dim els As New List(Of String)
        Dim first = True
        For Each e In q.SelectElements
            Select Case True
                Case TypeOf e Is SelectScalarExpression
                    Dim s = CType(e, SelectScalarExpression)
                    Dim x = Rx(s.Expression)
                    If s.ColumnName IsNot Nothing Then
                        x &= " AS " & Qt(s.ColumnName.Value)
                    ElseIf naming Then
                        Dim cr = TryCast(s.Expression, ColumnReferenceExpression)
                        If cr IsNot Nothing AndAlso cr.ColumnType = ColumnType.Regular AndAlso cr.MultiPartIdentifier IsNot Nothing Then
                            x &= " AS " & Qt(cr.MultiPartIdentifier.Identifiers.Last().Value)
                        Else
                            _exprN += 1
                            x &= " AS `__e" & _exprN & "`"
                        End If
                    End If
                    els.Add(x)
                Case TypeOf e Is SelectSetVariable
                    Dim s = CType(e, SelectSetVariable)
                    Dim v = "@" & VarName(s.Variable.Name)
                    els.Add(v & " := " & Assign(v, s.Variable, s.AssignmentKind, s.Expression) & If(first, " AS `__assign`", ""))
                Case Else
                    els.Add(Rx(e))
            End Select
            first = False
        Next
        sb.Append(String.Join(", ", els))
        If q.FromClause IsNot Nothing Then sb.Append(" " & Rx(q.FromClause))
        If q.WhereClause IsNot Nothing Then sb.Append(" " & Rx(q.WhereClause))
        If q.GroupByClause IsNot Nothing Then sb.Append(" " & Rx(q.GroupByClause))
        If q.HavingClause IsNot Nothing Then sb.Append(" " & HavingSql(q))
        If q.OrderByClause IsNot Nothing Then sb.Append(" " & Rx(q.OrderByClause))
        ' TOP becomes LIMIT with its expression as written, so TOP n PERCENT takes n rows and WITH
        ' TIES is dropped, unlike SQL Server.
        If q.TopRowFilter IsNot Nothing Then sb.Append(" LIMIT " & Rx(q.TopRowFilter.Expression))
        PopScope()
        Return sb.ToString()
    End Function

    ' SQL Server's HAVING may name a GROUP BY expression outside any aggregate; MariaDB's HAVING sees only
    ' the select list and grouped columns, so such an expression (one value a group) is written MIN(expr).
    Private Function HavingSql(q As QuerySpecification) As String
        Dim before = _havingGroups
        _havingGroups = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        If q.GroupByClause IsNot Nothing Then
            For Each g In q.GroupByClause.GroupingSpecifications
                Dim e = TryCast(g, ExpressionGroupingSpecification)
                If e IsNot Nothing AndAlso Not TypeOf e.Expression Is ColumnReferenceExpression Then _havingGroups.Add(SourceText(e.Expression))
            Next
        End If
        Try
            Return Rx(q.HavingClause)
        Finally
            _havingGroups = before
        End Try
    End Function

    Private Shared Function SourceText(f As TSqlFragment) As String
        Return Regex.Replace(TokensText(f, f.FirstTokenIndex, f.LastTokenIndex), "\s+", "")
    End Function

    Private Function TvfRef(t As SchemaObjectFunctionTableReference) As String
        Dim db = If(t.SchemaObject.DatabaseIdentifier IsNot Nothing AndAlso t.SchemaObject.DatabaseIdentifier.Value <> "", _schema.MapDatabase(t.SchemaObject.DatabaseIdentifier.Value), _db)
        Dim name = t.SchemaObject.BaseIdentifier.Value
        Dim def = _schema.GetTvf(db, name)
        If def Is Nothing Then Throw New TranslateException(208, "Invalid object name '" & name & "'.")
        Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For i = 0 To def.ParamNames.Count - 1
            Dim arg = If(i < t.Parameters.Count, Rx(t.Parameters(i)), "NULL")
            d(def.ParamNames(i)) = "(" & CastTo(arg, def.ParamTypes(i)) & ")"
        Next
        _subst.Push(d)
        ' the body is rendered in its own scope stack
        Dim saved = _scopes.ToList()
        _scopes.Clear()
        Dim body = Rx(def.Body)
        _scopes.AddRange(saved)
        _subst.Pop()
        Return "(" & body & ") AS " & Qt(If(t.Alias IsNot Nothing, t.Alias.Value, name))
    End Function

    Private Shared Function Unit(f As TSqlFragment) As String
        Dim s As String
        If TypeOf f Is ColumnReferenceExpression Then
            s = CType(f, ColumnReferenceExpression).MultiPartIdentifier.Identifiers.Last().Value
        ElseIf TypeOf f Is StringLiteral Then
            s = CType(f, StringLiteral).Value
        Else
            s = f.ScriptTokenStream(f.FirstTokenIndex).Text
        End If
        Select Case s.ToLowerInvariant()
            Case "year", "yy", "yyyy" : Return "YEAR"
            Case "quarter", "qq", "q" : Return "QUARTER"
            Case "month", "mm", "m" : Return "MONTH"
            Case "dayofyear", "dy", "y" : Return "DAYOFYEAR"
            Case "day", "dd", "d" : Return "DAY"
            Case "week", "wk", "ww" : Return "WEEK"
            Case "weekday", "dw", "w" : Return "WEEKDAY"
            Case "hour", "hh" : Return "HOUR"
            Case "minute", "mi", "n" : Return "MINUTE"
            Case "second", "ss", "s" : Return "SECOND"
            Case "millisecond", "ms" : Return "MILLISECOND"
        End Select
        Throw New TranslateException(155, "'" & s & "' is not a recognized datepart option.")
    End Function

    Private Function FuncCall(f As FunctionCall) As String
        Dim name = f.FunctionName.Value.ToUpperInvariant()
        If _havingGroups IsNot Nothing AndAlso {"COUNT", "COUNT_BIG", "SUM", "MIN", "MAX", "AVG"}.Contains(name) Then
            ' Inside an aggregate of HAVING the row values are meant, not the group's.
            Dim before = _havingGroups
            _havingGroups = Nothing
            Try
                Return FuncCall(f)
            Finally
                _havingGroups = before
            End Try
        End If
        Dim a = f.Parameters.Select(Function(p) Rx(p)).ToList()
        Select Case name
            Case "ISNULL" : Return "IFNULL(" & String.Join(", ", a) & ")"
            Case "GETDATE", "SYSDATETIME" : Return "NOW(3)"
            Case "GETUTCDATE" : Return "UTC_TIMESTAMP(3)"
            Case "DATEADD"
                Dim u = Unit(f.Parameters(0))
                Select Case u
                    Case "DAYOFYEAR", "WEEKDAY" : u = "DAY"
                    Case "MILLISECOND" : Return "DATE_ADD(" & a(2) & ", INTERVAL (" & a(1) & ") * 1000 MICROSECOND)"
                End Select
                Return "DATE_ADD(" & a(2) & ", INTERVAL (" & a(1) & ") " & u & ")"
            Case "DATEDIFF"
                Dim u = Unit(f.Parameters(0))
                Dim x = a(1), y = a(2)
                Select Case u
                    Case "YEAR" : Return "(YEAR(" & y & ") - YEAR(" & x & "))"
                    Case "QUARTER" : Return "((YEAR(" & y & ") * 4 + QUARTER(" & y & ")) - (YEAR(" & x & ") * 4 + QUARTER(" & x & ")))"
                    Case "MONTH" : Return "((YEAR(" & y & ") * 12 + MONTH(" & y & ")) - (YEAR(" & x & ") * 12 + MONTH(" & x & ")))"
                    Case "DAY", "DAYOFYEAR", "WEEKDAY" : Return "DATEDIFF(" & y & ", " & x & ")"
                    Case "WEEK" : Return "FLOOR((DATEDIFF(" & y & ", " & x & ") + DAYOFWEEK(" & x & ") - 1) / 7)"
                    Case "HOUR" : Return "TIMESTAMPDIFF(HOUR, DATE_FORMAT(" & x & ", '%Y-%m-%d %H:00:00'), DATE_FORMAT(" & y & ", '%Y-%m-%d %H:00:00'))"
                    Case "MINUTE" : Return "TIMESTAMPDIFF(MINUTE, DATE_FORMAT(" & x & ", '%Y-%m-%d %H:%i:00'), DATE_FORMAT(" & y & ", '%Y-%m-%d %H:%i:00'))"
                    Case "SECOND" : Return "TIMESTAMPDIFF(SECOND, DATE_FORMAT(" & x & ", '%Y-%m-%d %H:%i:%s'), DATE_FORMAT(" & y & ", '%Y-%m-%d %H:%i:%s'))"
                    Case Else : Return "FLOOR(TIMESTAMPDIFF(MICROSECOND, " & x & ", " & y & ") / 1000)"
                End Select
            Case "DATEPART", "DATENAME"
                Dim u = Unit(f.Parameters(0))
                Dim x = a(1)
                If name = "DATENAME" AndAlso u = "MONTH" Then Return "MONTHNAME(" & x & ")"
                If name = "DATENAME" AndAlso u = "WEEKDAY" Then Return "DAYNAME(" & x & ")"
                Dim r As String
                Select Case u
                    ' Weekday numbers always count Sunday as 1, because SET DATEFIRST is dropped;
                    ' SQL Server gives the same numbering only under its us_english default.
                    Case "WEEKDAY" : r = "DAYOFWEEK(" & x & ")"
                    Case "WEEK" : r = "(WEEK(" & x & ", 0) + 1)"
                    Case "MILLISECOND" : r = "FLOOR(MICROSECOND(" & x & ") / 1000)"
                    Case Else : r = u & "(" & x & ")"
                End Select
                Return If(name = "DATENAME", "CAST(" & r & " AS CHAR)", r)
            Case "LEN" : Return "CHAR_LENGTH(RTRIM(" & a(0) & "))"
            Case "DATALENGTH" : Return "LENGTH(" & a(0) & ")"
            Case "CHARINDEX" : Return "LOCATE(" & String.Join(", ", a) & ")"
            Case "STR"
                Dim len = If(a.Count > 1, a(1), "10")
                Dim dec = If(a.Count > 2, a(2), "0")
                Return "LPAD(CAST(CAST(ROUND(" & a(0) & ", " & dec & ") AS DECIMAL(38, " & dec & ")) AS CHAR), " & len & ", ' ')"
            Case "REPLICATE" : Return "REPEAT(" & String.Join(", ", a) & ")"
            ' Strings that SQL Server's ISNUMERIC accepts, such as a lone '$' or '1,000', give 0
            ' with this pattern.
            Case "ISNUMERIC" : Return "(CAST(" & a(0) & " AS CHAR) REGEXP '^[[:space:]]*[-+]?([0-9]+[.]?[0-9]*|[.][0-9]+)([eE][-+]?[0-9]+)?[[:space:]]*$')"
            Case "ISDATE" : Return "(CAST(" & a(0) & " AS DATETIME) IS NOT NULL)"
            Case "NEWID" : Return "UUID()"
            Case "ROUND"
                If a.Count = 3 AndAlso a(2).Trim() <> "0" Then Return "TRUNCATE(" & a(0) & ", " & a(1) & ")"
                Return "ROUND(" & a(0) & ", " & a(1) & ")"
            Case "SQUARE" : Return "POW(" & a(0) & ", 2)"
            Case "POWER" : Return "POW(" & String.Join(", ", a) & ")"
            Case "ERROR_MESSAGE" : Return "@__errmsg"
            Case "ERROR_NUMBER" : Return "@__errno"
            ' ERROR_LINE, ERROR_STATE and ERROR_SEVERITY are always 0 and ERROR_PROCEDURE NULL,
            ' whereas SQL Server reports them for the caught error.
            Case "ERROR_LINE", "ERROR_STATE", "ERROR_SEVERITY" : Return "0"
            Case "ERROR_PROCEDURE" : Return "NULL"
            ' IDENT_CURRENT ignores its table argument and, like SCOPE_IDENTITY, gives the last id
            ' this connection generated, whereas SQL Server returns that table's last identity
            ' from any session.
            Case "SCOPE_IDENTITY", "IDENT_CURRENT" : Return "LAST_INSERT_ID()"
            Case "COUNT_BIG" : name = "COUNT"
            Case "CONCAT" : Return "CONCAT_WS(''" & String.Concat(a.Select(Function(x) ", " & x)) & ")"
            Case "CHAR" : Return "CHAR(" & a(0) & " USING latin1)"
            Case "NCHAR" : Return "CHAR(" & a(0) & " USING utf8mb4)"
            Case "UNICODE" : Return "ORD(" & a(0) & ")"
            Case "DB_NAME" : Return "DATABASE()"
            ' User and host functions return fixed values here rather than the real login, host or
            ' application.
            Case "USER_NAME", "SUSER_SNAME", "SUSER_NAME", "SYSTEM_USER" : Return "'sa'"
            Case "HOST_NAME" : Return "'localhost'"
            Case "APP_NAME" : Return "''"
            Case "STUFF" : Return "INSERT(" & a(0) & ", " & a(1) & ", " & a(2) & ", " & a(3) & ")"
            Case "PATINDEX"
                ' PATINDEX only strips the % signs and searches for the rest literally, so _ and
                ' [] wildcards are not matched, whereas SQL Server matches the whole pattern.
                Return "LOCATE(REPLACE(" & a(0) & ", '%', ''), " & a(1) & ")"
            Case "LOG" : If a.Count = 1 Then Return "LN(" & a(0) & ")"
            Case "CEILING" : name = "CEILING"
            Case "ATN2" : name = "ATAN2"
            ' OBJECT_ID always returns NULL, so a test such as IF OBJECT_ID(...) IS NULL always
            ' takes the not-found branch, whereas SQL Server returns the object's id when it
            ' exists.
            Case "OBJECT_ID" : Return "NULL"
        End Select
        Dim s = name & "(" & If(f.UniqueRowFilter = UniqueRowFilter.Distinct, "DISTINCT ", "") & String.Join(", ", a) & ")"
        If f.CallTarget IsNot Nothing Then
            Dim mc = TryCast(f.CallTarget, MultiPartIdentifierCallTarget)
            If mc IsNot Nothing Then
                Dim parts = mc.MultiPartIdentifier.Identifiers.Select(Function(i) i.Value).Where(Function(v) Not v.Equals("dbo", StringComparison.OrdinalIgnoreCase)).ToList()
                If parts.Count > 0 Then s = Qt(_schema.MapDatabase(parts(0))) & "." & Qt(f.FunctionName.Value) & s.Substring(name.Length) Else s = Qt(f.FunctionName.Value) & s.Substring(name.Length)
            End If
        End If
        If f.OverClause IsNot Nothing Then s &= " " & Rx(f.OverClause)
        Return s
    End Function

    Private Function BinExpr(b As BinaryExpression) As String
        Select Case b.BinaryExpressionType
            Case BinaryExpressionType.Add
                Dim k1 = KindOf(b.FirstExpression), k2 = KindOf(b.SecondExpression)
                If k1 = "S"c OrElse k2 = "S"c Then
                    Return "CONCAT(" & Rx(b.FirstExpression) & ", " & Rx(b.SecondExpression) & ")"
                End If
                If k1 = "D"c AndAlso k2 <> "D"c Then Return "(" & Rx(b.FirstExpression) & " + INTERVAL (" & Rx(b.SecondExpression) & ") DAY)"
                If k2 = "D"c AndAlso k1 <> "D"c Then Return "(" & Rx(b.SecondExpression) & " + INTERVAL (" & Rx(b.FirstExpression) & ") DAY)"
                Return Rx(b.FirstExpression) & " + " & Rx(b.SecondExpression)
            Case BinaryExpressionType.Subtract
                If KindOf(b.FirstExpression) = "D"c AndAlso KindOf(b.SecondExpression) <> "D"c Then
                    Return "(" & Rx(b.FirstExpression) & " - INTERVAL (" & Rx(b.SecondExpression) & ") DAY)"
                End If
        End Select
        Return RenderDefault(b)
    End Function
End Class
