// Stand-in for C1.CalcEngine: evaluates the formula expressions the program passes (numbers, + - * /, parentheses)
// with the expression evaluator of System.Data; only the members the callers use.
using System;
using System.Data;
using System.Globalization;

namespace C1.CalcEngine
{
    public class C1CalcEngine
    {
        private string expression = "";
        public CultureInfo CultureInfo { get; set; } = CultureInfo.InvariantCulture;
        public string Expression { get { return expression; } set { expression = value ?? ""; } }

        /// <summary>True when the expression parses and evaluates to a number.</summary>
        public bool IsValid
        {
            get
            {
                try { Evaluate(); return true; } catch (Exception) { return false; }
            }
        }

        /// <summary>The value of the expression as a double (an empty expression is 0); division by zero gives infinity.</summary>
        public object Evaluate()
        {
            if (expression.Trim().Length == 0) return 0.0;
            using (var table = new DataTable { Locale = CultureInfo.InvariantCulture })
            {
                var text = expression.Trim();
                if (text.StartsWith("=")) text = text.Substring(1);
                var value = table.Compute(text, null);
                if (value == null || value is DBNull) throw new InvalidOperationException("No value");
                return Convert.ToDouble(value, CultureInfo.InvariantCulture);
            }
        }
    }
}
