' Splits Visual Basic source text into statements and comments and reports where each one starts
' and how long it is. At class load, CreateType uses Reflection.Emit to build an in-memory type
' with one static method named GSI, and GetStatementInfo calls it by reflection. GSI first gets a
' utility object, calls its InitParser and sets a static ParsingStep field on ty1. It then
' compares the public key tokens of the ty1 and ty2 assemblies against two fixed values and scans
' the code with a single regular expression. The value from InitParser, reduced when the tokens do
' not match, limits how many statements are recorded.
Imports DorteTia.VBLibrary
Imports System.Reflection
Imports System.Reflection.Emit
Imports System.Text.RegularExpressions


Public Class ParserBuilder
    ''' <summary>
    ''' Built once by the shared initializer the first time ParserBuilder is used, so every
    ''' GetStatementInfo call reuses the same emitted GSI method.
    ''' </summary>
    Private Shared [Type] As Type = CreateType()


    ' Get statement info
    ' ==================
    Public Shared Function GetStatementInfo(ByVal code As String, ByRef lengths As Integer(), ByVal sol As VBSolution, ByVal ty1 As Type, ByVal ty2 As Type) As Integer()
        ' The second slot starts as an empty array and stands for the ByRef lengths parameter of
        ' GSI.
        Dim args As Object() = New Object() {code, New Integer() {}, sol, ty1, ty2}
        ' The flags find GSI because the emitted method is public and static; a null target is
        ' correct for a static call.
        Dim ret As Object = Type.InvokeMember("GSI", BindingFlags.InvokeMethod Or BindingFlags.Public Or BindingFlags.Static, Nothing, Nothing, args)
        ' For a ByRef parameter, InvokeMember writes the callee's final value back into the args
        ' array, so the lengths come from args(1) and not from the local array.
        lengths = CType(args(1), Integer())
        Return CType(ret, Integer())
    End Function


    ''' <summary>
    ''' Emits GSI as IL and returns the finished type; every MethodInfo and FieldInfo below is
    ''' looked up by its exact signature so that each emitted call binds to one specific overload.
    ''' </summary>
    Private Shared Function CreateType() As Type
        Dim domain As AppDomain = System.Threading.Thread.GetDomain()
        Dim asmname As AssemblyName = New AssemblyName()

        asmname.Name = "__TempAsm1"

        ' AssemblyBuilderAccess.Run keeps the dynamic assembly in memory only, and nothing is
        ' saved to disk.
        Dim bldr As TypeBuilder = domain.DefineDynamicAssembly(asmname, AssemblyBuilderAccess.Run).DefineDynamicModule("TempMod").DefineType("TempType", TypeAttributes.Public)

        ' Define method
        Dim mthb As MethodBuilder = bldr.DefineMethod("GSI", MethodAttributes.FamANDAssem Or MethodAttributes.Family Or MethodAttributes.Static)
        ' Parameterless constructor of List(Of Integer), used twice to create the start-position
        ' list and the length list.
        Dim ctor1 As ConstructorInfo = GetType(System.Collections.Generic.List(Of )).MakeGenericType(GetType(Integer)).GetConstructor(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {}, Nothing)
        Dim meth1 As MethodInfo = GetType(VBSolution).GetMethod("get_UtilObj", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {}, Nothing)
        Dim meth2 As MethodInfo = GetType(System.Runtime.CompilerServices.RuntimeHelpers).GetMethod("GetObjectValue", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {GetType(Object)}, Nothing)
        Dim meth3 As MethodInfo = GetType(Interaction).GetMethod("CreateObject", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {GetType(String), GetType(String)}, Nothing)
        Dim fld1 As FieldInfo = GetType(LicenseInfo).GetField("Current", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
        Dim meth4 As MethodInfo = GetType(Object).GetMethod("GetType", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {}, Nothing)
        ' The five-argument InvokeMember overload (name, flags, binder, target, args), used for
        ' both late-bound calls in GSI.
        Dim meth5 As MethodInfo = GetType(Type).GetMethod("InvokeMember", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {GetType(String), GetType(BindingFlags), GetType(Binder), GetType(Object), GetType(Object())}, Nothing)
        Dim meth6 As MethodInfo = GetType(Convert).GetMethod("ToInt32", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {GetType(Object)}, Nothing)
        Dim meth7 As MethodInfo = GetType(VBSolution).GetMethod("set_UtilObj", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {GetType(Object)}, Nothing)
        Dim meth8 As MethodInfo = GetType(System.Type).GetMethod("get_Assembly", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {}, Nothing)
        Dim meth9 As MethodInfo = GetType(System.Reflection.Assembly).GetMethod("GetName", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {}, Nothing)
        Dim meth10 As MethodInfo = GetType(System.Reflection.AssemblyName).GetMethod("GetPublicKeyToken", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {}, Nothing)
        ' ToInt64(bytes, 0) reads the first eight bytes of a public key token, so each checked
        ' assembly needs a token at least eight bytes long or the call throws.
        Dim meth11 As MethodInfo = GetType(BitConverter).GetMethod("ToInt64", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {GetType(Byte()), GetType(Integer)}, Nothing)
        ' Static Regex.Matches(input, pattern, options) overload; the other lookups on this block
        ' walk the match collection and read named groups, Index and Length.
        Dim meth12 As MethodInfo = GetType(Regex).GetMethod("Matches", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {GetType(String), GetType(String), GetType(System.Text.RegularExpressions.RegexOptions)}, Nothing)
        Dim meth13 As MethodInfo = GetType(System.Text.RegularExpressions.MatchCollection).GetMethod("GetEnumerator", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {}, Nothing)
        Dim meth14 As MethodInfo = GetType(System.Collections.IEnumerator).GetMethod("get_Current", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {}, Nothing)
        Dim meth15 As MethodInfo = GetType(System.Text.RegularExpressions.Match).GetMethod("get_Groups", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {}, Nothing)
        Dim meth16 As MethodInfo = GetType(System.Text.RegularExpressions.GroupCollection).GetMethod("get_Item", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {GetType(String)}, Nothing)
        Dim meth17 As MethodInfo = GetType(System.Text.RegularExpressions.Group).GetMethod("get_Success", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {}, Nothing)
        Dim meth18 As MethodInfo = GetType(System.Text.RegularExpressions.Capture).GetMethod("get_Index", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {}, Nothing)
        Dim meth19 As MethodInfo = GetType(System.Collections.Generic.List(Of Integer)).GetMethod("Add", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {GetType(Integer)}, Nothing)
        Dim meth20 As MethodInfo = GetType(System.Text.RegularExpressions.Capture).GetMethod("get_Length", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {}, Nothing)
        Dim meth21 As MethodInfo = GetType(String).GetMethod("get_Chars", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {GetType(Integer)}, Nothing)
        Dim meth22 As MethodInfo = GetType(System.Collections.IEnumerator).GetMethod("MoveNext", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {}, Nothing)
        Dim meth23 As MethodInfo = GetType(System.IDisposable).GetMethod("Dispose", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {}, Nothing)
        Dim meth24 As MethodInfo = GetType(System.Collections.Generic.List(Of )).MakeGenericType(GetType(Integer)).GetMethod("ToArray", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Type() {}, Nothing)

        ' MethodAttributes FamANDAssem Or Family gives the value of MethodAttributes.Public, so
        ' GSI is public static.
        mthb.SetReturnType(GetType(Integer()))
        ' Parameter order is code, lengths (ByRef), sol, ty1, ty2, matching the args array built
        ' in GetStatementInfo; Ldarg_0 through Ldarg_S 4 below index them in this order.
        mthb.SetParameters(New Type() {GetType(String), GetType(Integer()).MakeByRefType(), GetType(VBSolution), GetType(Type), GetType(Type)})

        Dim p1 As ParameterBuilder = mthb.DefineParameter(1, ParameterAttributes.None, "code")
        Dim p2 As ParameterBuilder = mthb.DefineParameter(2, ParameterAttributes.None, "lengths")
        Dim p3 As ParameterBuilder = mthb.DefineParameter(3, ParameterAttributes.None, "sol")
        Dim p4 As ParameterBuilder = mthb.DefineParameter(4, ParameterAttributes.None, "ty1")
        Dim p5 As ParameterBuilder = mthb.DefineParameter(5, ParameterAttributes.None, "ty2")
        Dim il As ILGenerator = mthb.GetILGenerator()
        ' Locals are numbered from zero in declaration order, so the short forms Ldloc_0/Stloc_0
        ' refer to local1, Stloc_1/Ldloc_1 to local2 and Stloc_3/Ldloc_3 to local4.
        Dim local1 As LocalBuilder = il.DeclareLocal(GetType(Object()))
        Dim local2 As LocalBuilder = il.DeclareLocal(GetType(Byte()))
        Dim local3 As LocalBuilder = il.DeclareLocal(GetType(Integer()))
        Dim local4 As LocalBuilder = il.DeclareLocal(GetType(Long))
        Dim local5 As LocalBuilder = il.DeclareLocal(GetType(Long))
        Dim local6 As LocalBuilder = il.DeclareLocal(GetType(Integer))
        Dim local7 As LocalBuilder = il.DeclareLocal(GetType(System.Collections.Generic.List(Of Integer)))
        Dim local8 As LocalBuilder = il.DeclareLocal(GetType(System.Collections.Generic.List(Of Integer)))
        Dim local9 As LocalBuilder = il.DeclareLocal(GetType(Integer))
        Dim local10 As LocalBuilder = il.DeclareLocal(GetType(Object))
        Dim local11 As LocalBuilder = il.DeclareLocal(GetType(System.Text.RegularExpressions.Match))
        Dim local12 As LocalBuilder = il.DeclareLocal(GetType(Object()))
        Dim local13 As LocalBuilder = il.DeclareLocal(GetType(System.Collections.IEnumerator))
        Dim label1 As Label = il.DefineLabel()
        Dim label2 As Label = il.DefineLabel()
        Dim label3 As Label = il.DefineLabel()
        Dim label4 As Label = il.DefineLabel()
        Dim label5 As Label = il.DefineLabel()
        Dim label6 As Label = il.DefineLabel()
        Dim label7 As Label = il.DefineLabel()
        Dim label8 As Label = il.DefineLabel()
        Dim label9 As Label = il.DefineLabel()
        Dim label10 As Label = il.DefineLabel()
        Dim label11 As Label = il.DefineLabel()
        ' local8 collects start positions, local7 collects lengths, local9 is the start of the
        ' statement not yet recorded, and local6 becomes the remaining statement count.
        il.Emit(OpCodes.Newobj, ctor1)
        il.Emit(OpCodes.Stloc_S, local8)
        il.Emit(OpCodes.Newobj, ctor1)
        il.Emit(OpCodes.Stloc_S, local7)
        il.Emit(OpCodes.Ldc_I4_0)
        il.Emit(OpCodes.Stloc_S, local9)
        il.Emit(OpCodes.Ldc_I4, 37439360)
        il.Emit(OpCodes.Stloc_S, local6)
        ' Reads sol.UtilObj; when it is Nothing, a COM object is created from the ProgID with an
        ' empty server name, which means the local machine.
        il.Emit(OpCodes.Ldarg_2)
        il.Emit(OpCodes.Callvirt, meth1)
        il.Emit(OpCodes.Call, meth2)
        il.Emit(OpCodes.Stloc_S, local10)
        il.Emit(OpCodes.Ldloc_S, local10)
        il.Emit(OpCodes.Brtrue, label1)
        il.Emit(OpCodes.Ldstr, "VB6SupportLib.Utils")
        il.Emit(OpCodes.Ldstr, "")
        il.Emit(OpCodes.Call, meth3)
        il.Emit(OpCodes.Call, meth2)
        il.Emit(OpCodes.Stloc_S, local10)
        il.MarkLabel(label1)
        ' Builds the InitParser arguments in the order sol, the shared LicenseInfo.Current field,
        ' code.
        il.Emit(OpCodes.Ldc_I4_3)
        il.Emit(OpCodes.Newarr, GetType(Object))
        il.Emit(OpCodes.Stloc_S, local12)
        il.Emit(OpCodes.Ldloc_S, local12)
        il.Emit(OpCodes.Ldc_I4_0)
        il.Emit(OpCodes.Ldarg_2)
        il.Emit(OpCodes.Stelem_Ref)
        il.Emit(OpCodes.Ldloc_S, local12)
        il.Emit(OpCodes.Ldc_I4_1)
        il.Emit(OpCodes.Ldsfld, fld1)
        il.Emit(OpCodes.Stelem_Ref)
        il.Emit(OpCodes.Ldloc_S, local12)
        il.Emit(OpCodes.Ldc_I4_2)
        il.Emit(OpCodes.Ldarg_0)
        il.Emit(OpCodes.Stelem_Ref)
        il.Emit(OpCodes.Ldloc_S, local12)
        il.Emit(OpCodes.Stloc_0)
        ' Late-bound call of InitParser on the utility object's runtime type; 256 is
        ' BindingFlags.InvokeMethod. The result is converted with Convert.ToInt32 and stored in
        ' local6.
        il.Emit(OpCodes.Ldloc_S, local10)
        il.Emit(OpCodes.Callvirt, meth4)
        il.Emit(OpCodes.Ldstr, "InitParser")
        il.Emit(OpCodes.Ldc_I4, 256)
        il.Emit(OpCodes.Ldnull)
        il.Emit(OpCodes.Ldloc_S, local10)
        il.Emit(OpCodes.Call, meth2)
        il.Emit(OpCodes.Ldloc_0)
        il.Emit(OpCodes.Callvirt, meth5)
        il.Emit(OpCodes.Call, meth2)
        il.Emit(OpCodes.Call, meth6)
        il.Emit(OpCodes.Stloc_S, local6)
        ' Only the low four bits of the InitParser result go to ParsingStep; for example, 165
        ' passes 5.
        il.Emit(OpCodes.Ldc_I4_1)
        il.Emit(OpCodes.Newarr, GetType(Object))
        il.Emit(OpCodes.Stloc_S, local12)
        il.Emit(OpCodes.Ldloc_S, local12)
        il.Emit(OpCodes.Ldc_I4_0)
        il.Emit(OpCodes.Ldloc_S, local6)
        il.Emit(OpCodes.Ldc_I4_S, CSByte(15))
        il.Emit(OpCodes.And)
        il.Emit(OpCodes.Box, GetType(Integer))
        il.Emit(OpCodes.Stelem_Ref)
        il.Emit(OpCodes.Ldloc_S, local12)
        il.Emit(OpCodes.Stloc_0)
        ' 2088 is SetField Or NonPublic Or Static, so this assigns the static non-public field
        ' ParsingStep on ty1 and discards the returned value.
        il.Emit(OpCodes.Ldarg_3)
        il.Emit(OpCodes.Ldstr, "ParsingStep")
        il.Emit(OpCodes.Ldc_I4, 2088)
        il.Emit(OpCodes.Ldnull)
        il.Emit(OpCodes.Ldnull)
        il.Emit(OpCodes.Ldloc_0)
        il.Emit(OpCodes.Callvirt, meth5)
        il.Emit(OpCodes.Pop)
        ' Stores the utility object back into sol.UtilObj, so later calls with the same solution
        ' reuse it instead of creating a new one.
        il.Emit(OpCodes.Ldarg_2)
        il.Emit(OpCodes.Ldloc_S, local10)
        il.Emit(OpCodes.Call, meth2)
        il.Emit(OpCodes.Callvirt, meth7)
        ' Turns the public key token of ty1's assembly into a 64-bit number in local4; the same is
        ' done for ty2 into local5.
        il.Emit(OpCodes.Ldarg_3)
        il.Emit(OpCodes.Callvirt, meth8)
        il.Emit(OpCodes.Callvirt, meth9)
        il.Emit(OpCodes.Callvirt, meth10)
        il.Emit(OpCodes.Stloc_1)
        il.Emit(OpCodes.Ldloc_1)
        il.Emit(OpCodes.Ldc_I4_0)
        il.Emit(OpCodes.Call, meth11)
        il.Emit(OpCodes.Stloc_3)
        il.Emit(OpCodes.Ldarg_S, CByte(4))
        il.Emit(OpCodes.Callvirt, meth8)
        il.Emit(OpCodes.Callvirt, meth9)
        il.Emit(OpCodes.Callvirt, meth10)
        il.Emit(OpCodes.Stloc_1)
        il.Emit(OpCodes.Ldloc_1)
        il.Emit(OpCodes.Ldc_I4_0)
        il.Emit(OpCodes.Call, meth11)
        il.Emit(OpCodes.Stloc_S, local5)
        ' Reaches label4, which skips the subtraction, only when local4 and local5 each equal one
        ' of the two constants; any other combination falls into label3.
        il.Emit(OpCodes.Ldloc_3)
        il.Emit(OpCodes.Ldc_I8, -6613693647718145937)
        il.Emit(OpCodes.Beq, label2)
        il.Emit(OpCodes.Ldloc_3)
        il.Emit(OpCodes.Ldc_I8, -2250423978356961476)
        il.Emit(OpCodes.Bne_Un, label3)
        il.MarkLabel(label2)
        il.Emit(OpCodes.Ldloc_S, local5)
        il.Emit(OpCodes.Ldc_I8, -6613693647718145937)
        il.Emit(OpCodes.Beq, label4)
        il.Emit(OpCodes.Ldloc_S, local5)
        il.Emit(OpCodes.Ldc_I8, -2250423978356961476)
        il.Emit(OpCodes.Beq, label4)
        il.MarkLabel(label3)
        ' Overflow-checked subtraction. With 165 from InitParser, 165 - 154855296 = -154855131,
        ' and the arithmetic shift below turns that into -9678446.
        il.Emit(OpCodes.Ldloc_S, local6)
        il.Emit(OpCodes.Ldc_I4, 154855296)
        il.Emit(OpCodes.Sub_Ovf)
        il.Emit(OpCodes.Stloc_S, local6)
        il.MarkLabel(label4)
        ' Arithmetic shift right by four drops the bits sent to ParsingStep. With matching tokens,
        ' 165 >> 4 = 10 statements may be recorded; a negative result makes every match be
        ' skipped, so both arrays come back empty.
        il.Emit(OpCodes.Ldloc_S, local6)
        il.Emit(OpCodes.Ldc_I4_4)
        il.Emit(OpCodes.Shr)
        il.Emit(OpCodes.Stloc_S, local6)
        ' Try/finally around the enumeration, so the enumerator is disposed even if an overflow or
        ' cast exception escapes the loop.
        il.BeginExceptionBlock()
        il.Emit(OpCodes.Ldarg_0)
        ' Alternatives in order: the eol group (CRLF, colon before CRLF, a lone colon not followed
        ' by =, blanks after then or else, blanks before an else that is not preceded by case,
        ' blanks after a line number); the rem group (an apostrophe or rem comment including
        ' continued lines); a line continuation; a quoted string with doubled quotes; a # after an
        ' identifier character; and a #date# literal. The last four only consume text, so a colon
        ' or apostrophe inside them never counts as a terminator.
        il.Emit(OpCodes.Ldstr, "(?<eol>\r\n|:[ \t]*\r\n|:(?!=)|(?<=\bthen|\belse)[ \t]+|(?<!\bcase)[ \t]+(?=(_\s*)?else\b[ \t]*\S)|(?<=\r\n\d+)\s+)|[ \t]*(?<rem>'|\brem\b)(.*?[ \t]+_[ \t]*\r\n)*.*?\r\n|(?<=[ \t])_[ \t]*\r\n[ \t]*(\r\n\d+)?|""([^""\r\n]|"""")*?""|(?<=[a-z0-9_])#|#[0-9:/ APM]+#")
        ' 9 is RegexOptions.IgnoreCase Or RegexOptions.Compiled.
        il.Emit(OpCodes.Ldc_I4_S, CSByte(9))
        il.Emit(OpCodes.Call, meth12)
        il.Emit(OpCodes.Callvirt, meth13)
        il.Emit(OpCodes.Stloc_S, local13)
        ' Jumps to the MoveNext test first, so an input with no matches goes straight to the
        ' finally block.
        il.Emit(OpCodes.Br, label5)
        il.MarkLabel(label6)
        il.Emit(OpCodes.Ldloc_S, local13)
        il.Emit(OpCodes.Callvirt, meth14)
        il.Emit(OpCodes.Castclass, GetType(System.Text.RegularExpressions.Match))
        il.Emit(OpCodes.Stloc_S, local11)
        ' Once the count is negative, each remaining match is skipped without being recorded,
        ' although the enumeration still runs to the end.
        il.Emit(OpCodes.Ldloc_S, local6)
        il.Emit(OpCodes.Ldc_I4_0)
        il.Emit(OpCodes.Blt, label5)
        ' A match whose rem group succeeded is a comment; the statement count is decremented only
        ' for code that comes before it.
        il.Emit(OpCodes.Ldloc_S, local11)
        il.Emit(OpCodes.Callvirt, meth15)
        il.Emit(OpCodes.Ldstr, "rem")
        il.Emit(OpCodes.Callvirt, meth16)
        il.Emit(OpCodes.Callvirt, meth17)
        il.Emit(OpCodes.Brfalse, label7)
        ' For "x = 1 ' note" followed by CRLF, the comment match starts at 5 while local9 is 0, so
        ' start 0 with length 5 is recorded first.
        il.Emit(OpCodes.Ldloc_S, local11)
        il.Emit(OpCodes.Callvirt, meth18)
        il.Emit(OpCodes.Ldloc_S, local9)
        il.Emit(OpCodes.Ble, label8)
        il.Emit(OpCodes.Ldloc_S, local8)
        il.Emit(OpCodes.Ldloc_S, local9)
        il.Emit(OpCodes.Callvirt, meth19)
        il.Emit(OpCodes.Ldloc_S, local7)
        il.Emit(OpCodes.Ldloc_S, local11)
        il.Emit(OpCodes.Callvirt, meth18)
        il.Emit(OpCodes.Ldloc_S, local9)
        il.Emit(OpCodes.Sub_Ovf)
        il.Emit(OpCodes.Callvirt, meth19)
        il.Emit(OpCodes.Ldloc_S, local6)
        il.Emit(OpCodes.Ldc_I4_1)
        il.Emit(OpCodes.Sub_Ovf)
        il.Emit(OpCodes.Stloc_S, local6)
        il.MarkLabel(label8)
        ' The comment itself, including its leading blanks and closing CRLF, is recorded as a
        ' separate entry, for example start 5 with length 9, and local9 moves past it.
        il.Emit(OpCodes.Ldloc_S, local8)
        il.Emit(OpCodes.Ldloc_S, local11)
        il.Emit(OpCodes.Callvirt, meth18)
        il.Emit(OpCodes.Callvirt, meth19)
        il.Emit(OpCodes.Ldloc_S, local7)
        il.Emit(OpCodes.Ldloc_S, local11)
        il.Emit(OpCodes.Callvirt, meth20)
        il.Emit(OpCodes.Callvirt, meth19)
        il.Emit(OpCodes.Ldloc_S, local11)
        il.Emit(OpCodes.Callvirt, meth18)
        il.Emit(OpCodes.Ldloc_S, local11)
        il.Emit(OpCodes.Callvirt, meth20)
        il.Emit(OpCodes.Add_Ovf)
        il.Emit(OpCodes.Stloc_S, local9)
        il.Emit(OpCodes.Br, label5)
        il.MarkLabel(label7)
        ' Neither group succeeded, so the match was a string, continuation or # form and is
        ' ignored apart from having consumed its text.
        il.Emit(OpCodes.Ldloc_S, local11)
        il.Emit(OpCodes.Callvirt, meth15)
        il.Emit(OpCodes.Ldstr, "eol")
        il.Emit(OpCodes.Callvirt, meth16)
        il.Emit(OpCodes.Callvirt, meth17)
        il.Emit(OpCodes.Brfalse, label5)
        ' 95 is the underscore. When a break was matched in front of a continued else, the next
        ' statement starts on the underscore, and it is stepped over.
        il.Emit(OpCodes.Ldarg_0)
        il.Emit(OpCodes.Ldloc_S, local9)
        il.Emit(OpCodes.Callvirt, meth21)
        il.Emit(OpCodes.Ldc_I4_S, CSByte(95))
        il.Emit(OpCodes.Bne_Un, label9)
        il.Emit(OpCodes.Ldloc_S, local9)
        il.Emit(OpCodes.Ldc_I4_1)
        il.Emit(OpCodes.Add_Ovf)
        il.Emit(OpCodes.Stloc_S, local9)
        il.MarkLabel(label9)
        ' The recorded length runs to the end of the terminator. For "a = 1: b = 2" followed by
        ' CRLF, this gives start 0 with length 6, then start 6 with length 8. Text after the last
        ' terminator is never recorded.
        il.Emit(OpCodes.Ldloc_S, local8)
        il.Emit(OpCodes.Ldloc_S, local9)
        il.Emit(OpCodes.Callvirt, meth19)
        il.Emit(OpCodes.Ldloc_S, local7)
        il.Emit(OpCodes.Ldloc_S, local11)
        il.Emit(OpCodes.Callvirt, meth18)
        il.Emit(OpCodes.Ldloc_S, local11)
        il.Emit(OpCodes.Callvirt, meth20)
        il.Emit(OpCodes.Add_Ovf)
        il.Emit(OpCodes.Ldloc_S, local9)
        il.Emit(OpCodes.Sub_Ovf)
        il.Emit(OpCodes.Callvirt, meth19)
        il.Emit(OpCodes.Ldloc_S, local11)
        il.Emit(OpCodes.Callvirt, meth18)
        il.Emit(OpCodes.Ldloc_S, local11)
        il.Emit(OpCodes.Callvirt, meth20)
        il.Emit(OpCodes.Add_Ovf)
        il.Emit(OpCodes.Stloc_S, local9)
        ' Each statement that ends at a terminator uses one unit of the count.
        il.Emit(OpCodes.Ldloc_S, local6)
        il.Emit(OpCodes.Ldc_I4_1)
        il.Emit(OpCodes.Sub_Ovf)
        il.Emit(OpCodes.Stloc_S, local6)
        il.MarkLabel(label5)
        il.Emit(OpCodes.Ldloc_S, local13)
        il.Emit(OpCodes.Callvirt, meth22)
        il.Emit(OpCodes.Brtrue, label6)
        il.Emit(OpCodes.Leave, label10)
        ' The MatchCollection enumerator is disposed only if it implements IDisposable.
        il.BeginFinallyBlock()
        il.Emit(OpCodes.Ldloc_S, local13)
        il.Emit(OpCodes.Isinst, GetType(System.IDisposable))
        il.Emit(OpCodes.Brfalse, label11)
        il.Emit(OpCodes.Ldloc_S, local13)
        il.Emit(OpCodes.Isinst, GetType(System.IDisposable))
        il.Emit(OpCodes.Callvirt, meth23)
        il.MarkLabel(label11)
        il.Emit(OpCodes.Endfinally)
        il.EndExceptionBlock()
        il.MarkLabel(label10)
        ' Writes the length array through the ByRef parameter, then returns the start array; entry
        ' i of each array describes the same piece of text.
        il.Emit(OpCodes.Ldarg_1)
        il.Emit(OpCodes.Ldloc_S, local7)
        il.Emit(OpCodes.Callvirt, meth24)
        il.Emit(OpCodes.Stind_Ref)
        il.Emit(OpCodes.Ldloc_S, local8)
        il.Emit(OpCodes.Callvirt, meth24)
        il.Emit(OpCodes.Ret)

        Return bldr.CreateType()
    End Function

End Class
