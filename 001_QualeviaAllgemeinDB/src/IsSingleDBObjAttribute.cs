/*
 * Empty marker attribute for classes, allowed once per class and not inherited.
 */
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using System;
namespace Qualevia.Allgemein.DB;

[AttributeUsage(AttributeTargets.Class, AllowMultiple = false, Inherited = false)]
public class IsSingleDBObjAttribute : Attribute
	{
	}
