// Stand-in for the formula class clsEvaluate of the outside component bp_Evaluate (a VB6 program
// that is not to be had): evaluates an arithmetic expression with a point as decimal separator,
// through the bp_CalcEngine stand-in. The interface GUID is the stand-in's own.
namespace bp_Evaluate
{
    using System;
    using System.Globalization;
    using System.Runtime.InteropServices;

    [ComImport, Guid("7D0C1E61-3B4A-4E55-9C32-2A1F0E6B9D41"), CoClass(typeof(clsEvaluateClass))]
    public interface clsEvaluate
    {
        double EVALUATE(string sFormel);
    }

    [ClassInterface(ClassInterfaceType.None)]
    public class clsEvaluateClass : clsEvaluate
    {
        public double EVALUATE(string sFormel)
        {
            var engine = new bp_CalcEngine.CalcEngine { CultureInfo = CultureInfo.InvariantCulture };
            return Convert.ToDouble(engine.Parse(sFormel).Evaluate(), CultureInfo.InvariantCulture);
        }
    }
}
