/*
 * Assembly-level attribute that holds one file-name string, set once through its constructor and
 * read-only afterwards.
 */
using System;

[AttributeUsage(AttributeTargets.Assembly)]
public sealed class AssemblyFileNameAttribute : System.Attribute
{
    public AssemblyFileNameAttribute(string assemblyFileName)
    {
        this.AssemblyFileName = assemblyFileName;
    }
    public string AssemblyFileName { get; }
}
