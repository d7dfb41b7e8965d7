// Example that does SQL Server's part: it finds the public static procedure or function of the
// given name in the four assemblies, passes each argument as SqlString (a missing one as SQL NULL),
// invokes it, and prints what it returns and each output parameter as "@name = value". What the
// procedure sends through its pipe the stand-in writes to the console.
// Usage: dotnet run --project example -- <procedure> [arguments...]
using System;
using System.Data.SqlTypes;
using System.Linq;
using System.Reflection;

var method = new[]
    {
        typeof(spMD5VB.StoredProcedures), typeof(spLevenshteinVB.StoredProcedures),
        typeof(HelloWorldNameSpace2.HelloWorldClass), typeof(spRijndaelVB.StoredProcedures),
    }
    .SelectMany(type => type.GetMethods(BindingFlags.Public | BindingFlags.Static))
    .Single(m => m.Name == args[0]);
var parameters = method.GetParameters();
var values = parameters.Select((p, i) => i + 1 < args.Length
    ? new SqlString(args[i + 1])
    : (p.ParameterType.GetElementType() ?? p.ParameterType).GetField("Null").GetValue(null)).ToArray();
var result = method.Invoke(null, values);
if (method.ReturnType != typeof(void))
    Console.WriteLine(result);
foreach (var p in parameters.Where(p => p.ParameterType.IsByRef))
    Console.WriteLine($"@{p.Name} = {values[p.Position]}");
