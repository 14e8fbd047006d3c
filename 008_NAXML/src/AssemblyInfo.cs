using System.Xml.Serialization;
using System.CodeDom.Compiler;
using System.Reflection;

[assembly: System.Reflection.AssemblyVersion("22.6.600.8942")]
