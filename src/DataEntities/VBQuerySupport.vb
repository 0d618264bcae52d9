Imports System.Linq.Expressions
Imports Microsoft.EntityFrameworkCore.Query
Imports Microsoft.EntityFrameworkCore.Storage
Imports Microsoft.VisualBasic.CompilerServices
Imports Npgsql.EntityFrameworkCore.PostgreSQL.Storage.Internal

Namespace DataEntities

    ''' <summary>
    ''' Connects a context to PostgreSQL with the two services replaced that EF Core 3.1 needs to
    ''' translate the queries Visual Basic builds.
    ''' </summary>
    Friend Module VBQuerySupport

        ''' <summary>
        ''' Each context in this namespace calls this from OnConfiguring. It connects with UseNpgsql
        ''' and then replaces two EF Core services, so queries written in Visual Basic are rewritten
        ''' before translation and their parameters get names Npgsql accepts.
        ''' </summary>
        Friend Sub UseNpgsqlForVB(optionsBuilder As DbContextOptionsBuilder, connectionString As String)
            optionsBuilder.UseNpgsql(connectionString) _
                .ReplaceService(Of IQueryTranslationPreprocessorFactory, VBQueryTranslationPreprocessorFactory)() _
                .ReplaceService(Of ISqlGenerationHelper, VBSqlGenerationHelper)()
        End Sub

    End Module

    ''' <summary>
    ''' EF Core builds this through dependency injection in place of the default factory. It keeps
    ''' both dependency sets so that each preprocessor it creates gets what the relational base
    ''' class needs.
    ''' </summary>
    Friend Class VBQueryTranslationPreprocessorFactory
        Implements IQueryTranslationPreprocessorFactory

        Private ReadOnly _dependencies As QueryTranslationPreprocessorDependencies
        Private ReadOnly _relationalDependencies As RelationalQueryTranslationPreprocessorDependencies

        Public Sub New(dependencies As QueryTranslationPreprocessorDependencies, relationalDependencies As RelationalQueryTranslationPreprocessorDependencies)
            _dependencies = dependencies
            _relationalDependencies = relationalDependencies
        End Sub

        ''' <summary>
        ''' Called for each query compilation; each call returns a new preprocessor bound to that
        ''' compilation context.
        ''' </summary>
        Public Function Create(queryCompilationContext As QueryCompilationContext) As QueryTranslationPreprocessor Implements IQueryTranslationPreprocessorFactory.Create
            Return New VBQueryTranslationPreprocessor(_dependencies, _relationalDependencies, queryCompilationContext)
        End Function

    End Class

    Friend Class VBQueryTranslationPreprocessor
        Inherits RelationalQueryTranslationPreprocessor

        Public Sub New(dependencies As QueryTranslationPreprocessorDependencies, relationalDependencies As RelationalQueryTranslationPreprocessorDependencies, queryCompilationContext As QueryCompilationContext)
            MyBase.New(dependencies, relationalDependencies, queryCompilationContext)
        End Sub

        ''' <summary>
        ''' The mender runs first, so every relational step in the base class only sees the
        ''' rewritten tree.
        ''' </summary>
        Public Overrides Function Process(query As Expression) As Expression
            Return MyBase.Process(New VBExpressionMender().Visit(query))
        End Function

    End Class

    ''' <summary>
    ''' Rewrites the shapes Visual Basic gives that EF Core 3.1 cannot translate: a string = or &lt;&gt;
    ''' (Operators.CompareString(a, b, False) = 0), Is/IsNot Nothing on a navigation (compared as
    ''' Object), and the cast to IEnumerable around a collection navigation passed to Any and the like.
    ''' </summary>
    Friend Class VBExpressionMender
        Inherits ExpressionVisitor

        ''' <summary>
        ''' Only Equal and NotEqual nodes are changed; every other binary node goes to the base
        ''' visitor unchanged.
        ''' </summary>
        Protected Overrides Function VisitBinary(node As BinaryExpression) As Expression
            If node.NodeType <> ExpressionType.Equal AndAlso node.NodeType <> ExpressionType.NotEqual Then Return MyBase.VisitBinary(node)

            Dim left As Expression = Nothing
            Dim right As Expression = Nothing
            Dim compare = TryCast(node.Left, MethodCallExpression)
            Dim constant = TryCast(node.Right, ConstantExpression)
            Dim toObject = TryCast(node.Left, UnaryExpression)
            ' For example, c.CoName = name arrives as CompareString(c.CoName, name, False) = 0 and
            ' comes out as c.CoName == name. The third argument must be the constant False and the
            ' right side the constant 0, or the node is left alone.
            If compare IsNot Nothing AndAlso compare.Method.DeclaringType Is GetType(Operators) AndAlso compare.Method.Name = "CompareString" _
                AndAlso constant IsNot Nothing AndAlso 0.Equals(constant.Value) _
                AndAlso TypeOf compare.Arguments(2) Is ConstantExpression AndAlso False.Equals(CType(compare.Arguments(2), ConstantExpression).Value) Then
                ' Both operands are visited, so shapes nested inside them are rewritten as well.
                left = Visit(compare.Arguments(0))
                right = Visit(compare.Arguments(1))
            ElseIf toObject IsNot Nothing AndAlso toObject.NodeType = ExpressionType.Convert AndAlso toObject.Type Is GetType(Object) _
                AndAlso Not toObject.Operand.Type.IsValueType AndAlso constant IsNot Nothing AndAlso constant.Value Is Nothing Then
                left = Visit(toObject.Operand)
                ' The null constant is given the operand's own type so Expression.Equal gets two
                ' operands of the same type.
                right = Expression.Constant(Nothing, left.Type)
            Else
                Return MyBase.VisitBinary(node)
            End If
            ' The rebuilt node keeps the original comparison: = or Is stays Equal, and <> or IsNot
            ' stays NotEqual.
            Return If(node.NodeType = ExpressionType.Equal, Expression.Equal(left, right), Expression.NotEqual(left, right))
        End Function

        ''' <summary>
        ''' Drops a cast of a member to IEnumerable(Of T) when the member's type already implements
        ''' it. For example, Convert(c.Orders, IEnumerable(Of Order)) passed to Any becomes
        ''' c.Orders. Other conversions are not changed.
        ''' </summary>
        Protected Overrides Function VisitUnary(node As UnaryExpression) As Expression
            If node.NodeType = ExpressionType.Convert AndAlso TypeOf node.Operand Is MemberExpression _
                AndAlso node.Type.IsGenericType AndAlso node.Type.GetGenericTypeDefinition() Is GetType(IEnumerable(Of )) _
                AndAlso node.Type.IsAssignableFrom(node.Operand.Type) Then
                Return Visit(node.Operand)
            End If
            Return MyBase.VisitUnary(node)
        End Function

    End Class

    ''' <summary>
    ''' Visual Basic names a captured local $VB$Local_x, and Npgsql ends a parameter name at the $.
    ''' </summary>
    Friend Class VBSqlGenerationHelper
        Inherits NpgsqlSqlGenerationHelper

        Public Sub New(dependencies As RelationalSqlGenerationHelperDependencies)
            MyBase.New(dependencies)
        End Sub

        ''' <summary>
        ''' Each $ becomes _, so $VB$Local_id becomes _VB_Local_id before Npgsql adds its prefix.
        ''' </summary>
        Public Overrides Function GenerateParameterName(name As String) As String
            Return MyBase.GenerateParameterName(name.Replace("$", "_"))
        End Function

        ''' <summary>
        ''' The same replacement is needed here, so the placeholder in the SQL text matches the
        ''' parameter name made above.
        ''' </summary>
        Public Overrides Function GenerateParameterNamePlaceholder(name As String) As String
            Return MyBase.GenerateParameterNamePlaceholder(name.Replace("$", "_"))
        End Function

    End Class

End Namespace
