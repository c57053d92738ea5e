// Stand-in for the formula engine CalcEngine of the outside library bp_CalcEngine (not to be had):
// it parses an arithmetic expression into an Expression and evaluates it for real. Numbers are
// read in the engine's culture; + - * / ^, signs and parentheses; an identifier (letters, digits,
// _ and the IdentifierChars, not starting with a digit) is a value that GetExternalObject gives.
namespace bp_CalcEngine
{
    using System;
    using System.Globalization;

    public class CalcEngine
    {
        public CultureInfo CultureInfo { get; set; } = CultureInfo.InvariantCulture;

        /// <summary>
        /// Characters besides letters, digits and _ that identifiers may hold.
        /// </summary>
        public string IdentifierChars { get; set; } = "";

        public virtual Expression Parse(string expression)
        {
            var parser = new Parser(this, expression ?? "");
            Expression result = parser.Sum();
            parser.End();
            return result;
        }

        /// <summary>
        /// The value of an identifier in an expression; none here.
        /// </summary>
        public virtual object GetExternalObject(string identifier) => null;

        private sealed class Parser
        {
            private readonly CalcEngine engine;
            private readonly string text;
            private int position;

            public Parser(CalcEngine engine, string text)
            {
                this.engine = engine;
                this.text = text;
            }

            private char Next()
            {
                while (position < text.Length && char.IsWhiteSpace(text[position])) position++;
                return position < text.Length ? text[position] : '\0';
            }

            public void End()
            {
                if (Next() != '\0') throw new FormatException("Unexpected '" + text[position] + "' in: " + text);
            }

            public Expression Sum()
            {
                Expression left = Product();
                for (char op = Next(); op == '+' || op == '-'; op = Next())
                {
                    position++;
                    left = new Expression(left, op, Product());
                }
                return left;
            }

            private Expression Product()
            {
                Expression left = Power();
                for (char op = Next(); op == '*' || op == '/'; op = Next())
                {
                    position++;
                    left = new Expression(left, op, Power());
                }
                return left;
            }

            private Expression Power()
            {
                Expression left = Unary();
                if (Next() != '^') return left;
                position++;
                return new Expression(left, '^', Power());
            }

            private Expression Unary()
            {
                char c = Next();
                if (c == '-' || c == '+')
                {
                    position++;
                    return new Expression(new Expression(0.0), c, Unary());
                }
                return Atom();
            }

            private Expression Atom()
            {
                char c = Next();
                if (c == '(')
                {
                    position++;
                    Expression inner = Sum();
                    if (Next() != ')') throw new FormatException("Missing ')' in: " + text);
                    position++;
                    return inner;
                }
                string separator = engine.CultureInfo.NumberFormat.NumberDecimalSeparator;
                int start = position;
                if (char.IsDigit(c) || separator.IndexOf(c) == 0)
                {
                    while (position < text.Length && (char.IsDigit(text[position]) || string.CompareOrdinal(text, position, separator, 0, separator.Length) == 0))
                    {
                        position += char.IsDigit(text[position]) ? 1 : separator.Length;
                    }
                    return new Expression(double.Parse(text.Substring(start, position - start), NumberStyles.Float, engine.CultureInfo));
                }
                while (position < text.Length && (char.IsLetterOrDigit(text[position]) || text[position] == '_' || engine.IdentifierChars.IndexOf(text[position]) >= 0)) position++;
                if (position == start) throw new FormatException("Expected a value at " + start + " in: " + text);
                string identifier = text.Substring(start, position - start);
                return new Expression(() => engine.GetExternalObject(identifier), identifier);
            }
        }
    }

    /// <summary>
    /// A parsed expression: a number, an identifier's value, or an operation on two expressions.
    /// </summary>
    public class Expression
    {
        private readonly double number;
        private readonly Func<object> value;
        private readonly string identifier;
        private readonly Expression left, right;
        private readonly char op;

        internal Expression(double number)
        {
            this.number = number;
        }

        internal Expression(Func<object> value, string identifier)
        {
            this.value = value;
            this.identifier = identifier;
        }

        internal Expression(Expression left, char op, Expression right)
        {
            this.left = left;
            this.op = op;
            this.right = right;
        }

        public object Evaluate() => Value();

        private double Value()
        {
            if (value != null)
            {
                object result = value();
                if (result == null) throw new ArgumentException("Unknown identifier: " + identifier);
                return Convert.ToDouble(result is Expression expression ? expression.Evaluate() : result, CultureInfo.InvariantCulture);
            }
            if (left == null) return number;
            double a = left.Value(), b = right.Value();
            switch (op)
            {
                case '+': return a + b;
                case '-': return a - b;
                case '*': return a * b;
                case '/': return a / b;
                default: return Math.Pow(a, b);
            }
        }
    }
}
