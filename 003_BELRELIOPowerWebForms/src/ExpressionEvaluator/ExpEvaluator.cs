/*
 * Turns a formula string into a value in two passes. Tokenize splits the text into numbers, quoted
 * texts, names and operators. A recursive-descent parser, one method per precedence level from or
 * down to primary, then builds a tree of delegates, and Eval runs it once the whole token list is
 * consumed. Parsing keeps its state in _Formula, _Tokens and _Position, which Eval resets, so an
 * instance parses one formula at a time. Function calls are bound while parsing, built-ins before
 * the objects given to AddExtraFunctions, and argument counts are checked then, before anything is
 * evaluated.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Text;

namespace BELRELIO.PowerWebForms.ExpressionEvaluator
{
    /// <summary>
    /// Evaluates the formulas and conditions of form designs: numbers, 'strings' or "strings",
    /// true/false, arithmetic (+ - * / %), comparison (= == &lt;&gt; != &lt; &lt;= &gt; &gt;=), concatenation
    /// (+ on a string, or &amp;), and/or/not (also &amp;&amp; || !), the designer's functions (now, today,
    /// day, month, year, date, adddays, addmonths, addyears, rnd, mid, len, trim, ifn, ifd, ifs,
    /// format, ucase, lcase, wcase, replace, int, round, nn, nnf, nnus, part) and the public
    /// methods of the objects given to AddExtraFunctions. Names are case-insensitive. Field tokens
    /// are replaced by the callers before evaluation, so their values reach the formula as text.
    /// </summary>
    public class ExpEvaluator
    {
        /// <summary>
        /// Shared by every instance for rnd(); each use locks on it, because System.Random must not
        /// be used from several threads at once.
        /// </summary>
        private static Random _Random = new Random();
        /// <summary>
        /// Searched in the order the objects were added; the first object with a matching method
        /// wins, and the built-in functions are matched before any of these.
        /// </summary>
        private List<object> _ExtraFunctions = new List<object>();

        /// <summary>
        /// Used only by error messages, which quote the whole formula.
        /// </summary>
        private string _Formula;
        /// <summary>
        /// Always ends with an End token, so Current never reads past the list; _Position moves
        /// forward only through Accept and ParsePrimary.
        /// </summary>
        private List<Token> _Tokens;
        private int _Position;

        private enum TokenKind { Number, Text, Name, Operator, End }

        private class Token
        {
            public TokenKind Kind;
            public string Text;
            /// <summary>
            /// Index of the token's first character counted from 0; messages add 1, so the first
            /// character is reported as position 1.
            /// </summary>
            public int Position;
        }

        /// <summary>
        /// Makes the public methods of the given object callable by name in formulas, for example
        /// EvalHelper's ViewMode() or UserInGroup('Owners').
        /// </summary>
        public void AddExtraFunctions(object functions)
        {
            _ExtraFunctions.Add(functions);
        }

        /// <summary>
        /// Evaluates the formula and returns its value: a decimal, string, bool or DateTime, or what
        /// an extra function returned. Throws an exception naming the fault when the formula is
        /// malformed or a value does not fit its operator or function.
        /// </summary>
        public object Eval(string formula)
        {
            // Whitespace-only text is rejected here as well, since Tokenize would give only the
            // End token and the parser would report the end of formula as unexpected.
            if (String.IsNullOrEmpty(formula) || formula.Trim().Length == 0)
                throw new Exception("The formula is empty.");
            _Formula = formula;
            _Tokens = Tokenize(formula);
            _Position = 0;
            // This only parses: no function has run yet, so a syntax error or a wrong argument
            // count is thrown before now() or any extra function is called.
            Func<object> expression = ParseOr();
            // Without this check trailing tokens would be ignored: in '1 2' ParseOr stops after 1
            // and leaves the Number token 2 current.
            if (Current.Kind != TokenKind.End)
                throw SyntaxError("Unexpected '" + Current.Text + "'");
            return expression();
        }

        #region Tokenizer
        /// <summary>
        /// FirstOrDefault takes the first operator that matches at the current index, so each
        /// two-character operator must come before its one-character prefix; with '&lt;' first,
        /// '&lt;=' would split into '&lt;' and '='.
        /// </summary>
        private static readonly string[] Operators = { "==", "<>", "!=", "<=", ">=", "&&", "||", "=", "<", ">", "!", "&", "+", "-", "*", "/", "%", "(", ")", "," };

        private List<Token> Tokenize(string formula)
        {
            List<Token> tokens = new List<Token>();
            int i = 0;
            while (i < formula.Length)
            {
                char c = formula[i];
                if (Char.IsWhiteSpace(c))
                {
                    i++;
                    continue;
                }
                int start = i;
                // A number starts with a digit, or with a dot followed by a digit ('.5'). The run
                // then takes every digit and dot, so '1.2.3' becomes one token that ParsePrimary
                // rejects. No sign is read here; '-' is an operator for ParseUnary.
                if (Char.IsDigit(c) || (c == '.' && i + 1 < formula.Length && Char.IsDigit(formula[i + 1])))
                {
                    while (i < formula.Length && (Char.IsDigit(formula[i]) || formula[i] == '.')) i++;
                    tokens.Add(new Token() { Kind = TokenKind.Number, Text = formula.Substring(start, i - start), Position = start });
                }
                else if (Char.IsLetter(c) || c == '_')
                {
                    while (i < formula.Length && (Char.IsLetterOrDigit(formula[i]) || formula[i] == '_')) i++;
                    // Names are letters, digits and underscores, not starting with a digit; and,
                    // or, not, true and false are Name tokens too, recognised later by Accept.
                    tokens.Add(new Token() { Kind = TokenKind.Name, Text = formula.Substring(start, i - start), Position = start });
                }
                else if (c == '\'' || c == '"')
                {
                    // A quote is written inside a string of the same quotes by doubling it: 'O''Neil'.
                    StringBuilder text = new StringBuilder();
                    i++;
                    while (true)
                    {
                        if (i >= formula.Length)
                            throw new Exception("Unterminated string starting at position " + (start + 1) + " in formula: " + formula);
                        // Only the quote that opened the string can close it, so 'say "hi"' keeps
                        // its double quotes as text.
                        if (formula[i] == c)
                        {
                            if (i + 1 < formula.Length && formula[i + 1] == c)
                            {
                                text.Append(c);
                                i += 2;
                                continue;
                            }
                            i++;
                            break;
                        }
                        text.Append(formula[i++]);
                    }
                    // The token holds the unquoted content, while Position still points at the
                    // opening quote for messages.
                    tokens.Add(new Token() { Kind = TokenKind.Text, Text = text.ToString(), Position = start });
                }
                else
                {
                    string op = Operators.FirstOrDefault(o => String.CompareOrdinal(formula, i, o, 0, o.Length) == 0);
                    if (op == null)
                        throw new Exception("Unexpected character '" + c + "' at position " + (start + 1) + " in formula: " + formula);
                    i += op.Length;
                    tokens.Add(new Token() { Kind = TokenKind.Operator, Text = op, Position = start });
                }
            }
            // The End token lets the parser read Current without bounds checks, and its text reads
            // well in messages such as Expected ')' but found 'end of formula'.
            tokens.Add(new Token() { Kind = TokenKind.End, Text = "end of formula", Position = formula.Length });
            return tokens;
        }

        private Token Current
        {
            get { return _Tokens[_Position]; }
        }

        /// <summary>
        /// Moves past the current token when it is one of the given operators or keywords.
        /// </summary>
        private string Accept(params string[] texts)
        {
            Token t = Current;
            // Operators and names are both matched ignoring case, so AND, And and and are one
            // keyword; the lowercase return lets callers switch on a single spelling.
            if ((t.Kind == TokenKind.Operator || t.Kind == TokenKind.Name)
                && texts.Any(x => String.Equals(x, t.Text, StringComparison.OrdinalIgnoreCase)))
            {
                _Position++;
                return t.Text.ToLowerInvariant();
            }
            return null;
        }

        private void Expect(string text)
        {
            if (Accept(text) == null)
                throw SyntaxError("Expected '" + text + "' but found '" + Current.Text + "'");
        }

        private Exception SyntaxError(string message)
        {
            // Reports where the current token starts, the one that did not fit, counted from 1.
            return new Exception(message + " at position " + (Current.Position + 1) + " in formula: " + _Formula);
        }
        #endregion

        #region Parser
        // Each level returns a delegate, so ifn/ifd/ifs and and/or evaluate only what they need.

        private Func<object> ParseOr()
        {
            // Lowest precedence, so a or b and c groups as a or (b and c); each pass of the loop
            // wraps the delegate built so far, so a or b or c folds as (a or b) or c.
            Func<object> left = ParseAnd();
            while (Accept("or", "||") != null)
            {
                Func<object> l = left, right = ParseAnd();
                // C#'s || skips right() when the left side is true, so functions in the right
                // operand are not run; each operand that is evaluated must read as a bool, and a
                // value such as 'yes' throws.
                left = () => ToBool(l()) || ToBool(right());
            }
            return left;
        }

        private Func<object> ParseAnd()
        {
            Func<object> left = ParseNot();
            // and binds tighter than or but looser than not.
            while (Accept("and", "&&") != null)
            {
                Func<object> l = left, right = ParseNot();
                left = () => ToBool(l()) && ToBool(right());
            }
            return left;
        }

        private Func<object> ParseNot()
        {
            // Recursion allows stacked negation such as 'not not x'; not sits above comparison, so
            // 'not a = b' means not (a = b).
            if (Accept("not", "!") != null)
            {
                Func<object> operand = ParseNot();
                return () => !ToBool(operand());
            }
            return ParseComparison();
        }

        private Func<object> ParseComparison()
        {
            Func<object> left = ParseConcatenation();
            string op;
            // Comparisons chain left to right: 1 < 2 < 3 compares the bool true with 3, which
            // Compare ends up comparing as the texts 'true' and '3', giving false.
            while ((op = Accept("==", "=", "<>", "!=", "<=", ">=", "<", ">")) != null)
            {
                Func<object> l = left, right = ParseConcatenation();
                switch (op)
                {
                    case "=":
                    // '=' and '==' are the same test, as are '<>' and '!='.
                    case "==": left = () => Compare(l(), right()) == 0; break;
                    case "<>":
                    case "!=": left = () => Compare(l(), right()) != 0; break;
                    case "<": left = () => Compare(l(), right()) < 0; break;
                    case "<=": left = () => Compare(l(), right()) <= 0; break;
                    case ">": left = () => Compare(l(), right()) > 0; break;
                    default: left = () => Compare(l(), right()) >= 0; break;
                }
            }
            return left;
        }

        private Func<object> ParseConcatenation()
        {
            // '&' binds looser than + and -, so 1 + 2 & 3 becomes 3 & 3, the text '33'.
            Func<object> left = ParseAdditive();
            while (Accept("&") != null)
            {
                Func<object> l = left, right = ParseAdditive();
                left = () => ToText(l()) + ToText(right());
            }
            return left;
        }

        private Func<object> ParseAdditive()
        {
            Func<object> left = ParseMultiplicative();
            string op;
            while ((op = Accept("+", "-")) != null)
            {
                Func<object> l = left, right = ParseMultiplicative();
                // Only + goes through Add, which may join texts; -, * , / and % always need
                // numbers.
                if (op == "+")
                    left = () => Add(l(), right());
                else
                    left = () => ToNumber(l()) - ToNumber(right());
            }
            return left;
        }

        private Func<object> ParseMultiplicative()
        {
            // Division is decimal, so 1 / 3 gives 0.3333333333333333333333333333, and a zero
            // divisor throws DivideByZeroException when the formula is evaluated.
            Func<object> left = ParseUnary();
            string op;
            while ((op = Accept("*", "/", "%")) != null)
            {
                Func<object> l = left, right = ParseUnary();
                if (op == "*")
                    left = () => ToNumber(l()) * ToNumber(right());
                else if (op == "/")
                    left = () => ToNumber(l()) / ToNumber(right());
                else
                    left = () => ToNumber(l()) % ToNumber(right());
            }
            return left;
        }

        private Func<object> ParseUnary()
        {
            // Unary signs bind tighter than * and /, so -2 * 3 is (-2) * 3; a leading + still
            // demands a number, so +'a' throws.
            string op = Accept("-", "+");
            if (op != null)
            {
                Func<object> operand = ParseUnary();
                if (op == "-")
                    return () => -ToNumber(operand());
                return () => ToNumber(operand());
            }
            return ParsePrimary();
        }

        private Func<object> ParsePrimary()
        {
            Token t = Current;
            if (t.Kind == TokenKind.Number)
            {
                decimal number;
                // The token holds only digits and dots, so invariant parsing with just a decimal
                // point accepts '12.5' and '.5' but not '1.2.3'.
                if (!Decimal.TryParse(t.Text, NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, out number))
                    throw SyntaxError("Invalid number '" + t.Text + "'");
                _Position++;
                object value = number;
                return () => value;
            }
            if (t.Kind == TokenKind.Text)
            {
                _Position++;
                // The lambda captures the token, so evaluation returns its unquoted text.
                return () => t.Text;
            }
            if (Accept("(") != null)
            {
                // Parentheses restart at the lowest level and add no delegate of their own.
                Func<object> inner = ParseOr();
                Expect(")");
                return inner;
            }
            if (t.Kind == TokenKind.Name)
            {
                if (Accept("true") != null) return () => true;
                if (Accept("false") != null) return () => false;
                // Any other name must be a call: it is consumed and a following '(' is required,
                // so a bare field name left in the formula gives 'Unknown name'.
                _Position++;
                if (Accept("(") == null)
                    throw new Exception("Unknown name '" + t.Text + "' at position " + (t.Position + 1) + " in formula: " + _Formula);
                List<Func<object>> args = new List<Func<object>>();
                // '()' gives zero arguments; otherwise each argument is a full expression and
                // commas separate them, so f(a, b or c) has two.
                if (Accept(")") == null)
                {
                    do
                    {
                        args.Add(ParseOr());
                    }
                    while (Accept(",") != null);
                    Expect(")");
                }
                // The name keeps its spelling; MakeCall lowercases it for the switch, and
                // MakeExtraCall compares it ignoring case.
                return MakeCall(t.Text, args.ToArray());
            }
            throw SyntaxError("Unexpected '" + t.Text + "'");
        }
        #endregion

        #region Functions
        private Func<object> MakeCall(string name, Func<object>[] a)
        {
            // Each case checks the argument count at parse time and returns a delegate that
            // evaluates its arguments only when it runs, and only the ones it needs.
            switch (name.ToLowerInvariant())
            {
                case "now": Arguments(name, a, 0); return () => DateTime.Now;
                case "today": Arguments(name, a, 0); return () => DateTime.Today;
                // day, month and year return decimals so they mix with other numbers; a text
                // argument is read as a date by ToDate.
                case "day": Arguments(name, a, 1); return () => (decimal)ToDate(a[0]()).Day;
                case "month": Arguments(name, a, 1); return () => (decimal)ToDate(a[0]()).Month;
                case "year": Arguments(name, a, 1); return () => (decimal)ToDate(a[0]()).Year;
                // Each part is truncated by ToInt, so date(5.9, 1, 1) builds year 5; an impossible
                // date, such as month 13, throws from the DateTime constructor when the formula is
                // evaluated.
                case "date": Arguments(name, a, 3); return () => new DateTime(ToInt(a[0]()), ToInt(a[1]()), ToInt(a[2]()));
                // Days go through double, so fractions count: adddays(d, 0.5) adds twelve hours,
                // while months and years are truncated to whole numbers.
                case "adddays": Arguments(name, a, 2); return () => ToDate(a[0]()).AddDays((double)ToNumber(a[1]()));
                case "addmonths": Arguments(name, a, 2); return () => ToDate(a[0]()).AddMonths(ToInt(a[1]()));
                case "addyears": Arguments(name, a, 2); return () => ToDate(a[0]()).AddYears(ToInt(a[1]()));
                case "rnd": Arguments(name, a, 0); return () => { lock (_Random) return (decimal)_Random.NextDouble(); };
                case "mid":
                    // The index counts from 0, as String.Substring; a part beyond the text is cut off.
                    Arguments(name, a, 2, 3);
                    return () =>
                    {
                        string s = ToText(a[0]());
                        // Negative values count as 0. Example: mid('abcdef', 2, 10) has index 2
                        // and length min(10, 6 - 2) = 4, giving 'cdef'; mid('abc', 5) clamps the
                        // index to 3 and gives ''.
                        int index = Math.Min(Math.Max(ToInt(a[1]()), 0), s.Length);
                        int length = a.Length == 3 ? Math.Min(Math.Max(ToInt(a[2]()), 0), s.Length - index) : s.Length - index;
                        return s.Substring(index, length);
                    };
                // len counts the characters of the value's text form; decimals keep their scale,
                // so len(12.50) is 5.
                case "len": Arguments(name, a, 1); return () => (decimal)ToText(a[0]()).Length;
                case "trim": Arguments(name, a, 1); return () => ToText(a[0]()).Trim();
                // ifn, ifd and ifs run only the branch the condition picks and then convert it to
                // a number, date or text, so the other branch may hold a value that would not
                // convert.
                case "ifn": Arguments(name, a, 3); return () => ToNumber(ToBool(a[0]()) ? a[1]() : a[2]());
                case "ifd": Arguments(name, a, 3); return () => ToDate(ToBool(a[0]()) ? a[1]() : a[2]());
                case "ifs": Arguments(name, a, 3); return () => ToText(ToBool(a[0]()) ? a[1]() : a[2]());
                case "format": Arguments(name, a, 2); return () => Format(a[0](), ToText(a[1]()));
                case "ucase": Arguments(name, a, 1); return () => ToText(a[0]()).ToUpper(CultureInfo.CurrentCulture);
                case "lcase": Arguments(name, a, 1); return () => ToText(a[0]()).ToLower(CultureInfo.CurrentCulture);
                // Lowercasing first matters because ToTitleCase leaves all-uppercase words as they
                // are; this way 'BIG RED BOX' becomes 'Big Red Box'.
                case "wcase": Arguments(name, a, 1); return () => CultureInfo.CurrentCulture.TextInfo.ToTitleCase(ToText(a[0]()).ToLower(CultureInfo.CurrentCulture));
                // String.Replace matches ordinally and case-sensitively, and an empty search text
                // makes it throw.
                case "replace": Arguments(name, a, 3); return () => ToText(a[0]()).Replace(ToText(a[1]()), ToText(a[2]()));
                // int floors rather than truncates: int(-1.5) is -2, while values read through
                // ToInt, such as round's digits, truncate toward zero.
                case "int": Arguments(name, a, 1); return () => Math.Floor(ToNumber(a[0]()));
                // Midpoints round away from zero, so round(2.345, 2) is 2.35 and round(-0.5, 0) is
                // -1; Math.Round accepts only 0 to 28 digits.
                case "round": Arguments(name, a, 2); return () => Math.Round(ToNumber(a[0]()), ToInt(a[1]()), MidpointRounding.AwayFromZero);
                // nn and nnus differ only in the culture used to read text: nnus('1,234.5') is
                // 1234.5, while nn uses the current culture's separators; blank or unreadable text
                // gives 0.
                case "nn": Arguments(name, a, 1); return () => NumberOrZero(a[0](), CultureInfo.CurrentCulture);
                case "nnus": Arguments(name, a, 1); return () => NumberOrZero(a[0](), Utils.CI_US);
                // Example: nnf('', 'N2') formats 0 as '0.00' in a culture whose decimal separator
                // is a dot.
                case "nnf": Arguments(name, a, 2); return () => NumberOrZero(a[0](), CultureInfo.CurrentCulture).ToString(ToText(a[1]()), CultureInfo.CurrentCulture);
                case "part":
                    // The index counts from 0; a part that is not there gives "".
                    Arguments(name, a, 3);
                    return () =>
                    {
                        // Split keeps empty parts, so part('a;;c', ';', 2) is 'c' and part('a;;c',
                        // ';', 1) is ''.
                        string[] parts = ToText(a[0]()).Split(new string[] { ToText(a[1]()) }, StringSplitOptions.None);
                        int index = ToInt(a[2]());
                        return index >= 0 && index < parts.Length ? parts[index] : "";
                    };
            }
            // Only names not matched above reach the extra functions, so a built-in name hides an
            // extra method with the same name.
            return MakeExtraCall(name, a);
        }

        private void Arguments(string name, Func<object>[] args, params int[] counts)
        {
            // Counts are checked while parsing, so 'len()' fails even inside an ifs branch that
            // would never run.
            if (!counts.Contains(args.Length))
                throw new Exception("Function '" + name + "' expects " + String.Join(" or ", counts.Select(c => c.ToString()).ToArray())
                    + " argument(s) but got " + args.Length + " in formula: " + _Formula);
        }

        /// <summary>
        /// Finds a public method of the extra function objects by name (case-insensitive) and
        /// number of parameters; each argument is converted to its parameter's type.
        /// </summary>
        private Func<object> MakeExtraCall(string name, Func<object>[] a)
        {
            foreach (object target in _ExtraFunctions)
            {
                // Searches the public instance and static methods of the object's runtime type,
                // skipping those declared by object and special-name ones such as property
                // getters. Only the parameter count is matched, not the types, so among same-count
                // overloads the first one GetMethods returns is used.
                MethodInfo method = target.GetType().GetMethods(BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static)
                    .FirstOrDefault(m => m.DeclaringType != typeof(object) && !m.IsSpecialName
                        && String.Equals(m.Name, name, StringComparison.OrdinalIgnoreCase)
                        && m.GetParameters().Length == a.Length);
                if (method == null)
                    continue;
                ParameterInfo[] parameters = method.GetParameters();
                return () =>
                {
                    object[] values = new object[a.Length];
                    // Arguments are evaluated again on every call, left to right, and ConvertTo
                    // turns each one into its parameter's type.
                    for (int i = 0; i < a.Length; i++)
                        values[i] = ConvertTo(a[i](), parameters[i].ParameterType);
                    object result;
                    try
                    {
                        // Static methods are invoked without a target.
                        result = method.Invoke(method.IsStatic ? null : target, values);
                    }
                    catch (TargetInvocationException ex)
                    {
                        // Reflection wraps whatever the method throws; passing the inner message
                        // on lets the formula error name the real cause.
                        throw new Exception("Function '" + name + "' failed: " + ex.InnerException.Message, ex.InnerException);
                    }
                    // Numeric results become decimal so they mix with formula numbers: an int 3
                    // from an extra method compares equal to the literal 3.
                    return IsNumber(result) ? Convert.ToDecimal(result, CultureInfo.InvariantCulture) : result;
                };
            }
            throw new Exception("Unknown function '" + name + "' with " + a.Length + " argument(s) in formula: " + _Formula);
        }

        private static object ConvertTo(object value, Type type)
        {
            if (type == typeof(string)) return ToText(value);
            if (type == typeof(bool)) return ToBool(value);
            if (type == typeof(DateTime)) return ToDate(value);
            // Numeric parameters are read as a decimal first, then Convert.ChangeType rounds to
            // the nearest integer for integer types, halves to even: 2.7 gives 3 and 2.5 gives 2,
            // unlike the truncating ToInt. Any other parameter type gets the value unchanged.
            if (type.IsPrimitive || type == typeof(decimal)) return Convert.ChangeType(ToNumber(value), type, CultureInfo.InvariantCulture);
            return value;
        }
        #endregion

        #region Values
        private static bool IsNumber(object value)
        {
            // char is not counted, so a char returned by an extra function is compared and joined
            // as text.
            return value is decimal || value is int || value is long || value is double || value is float
                || value is short || value is byte || value is uint || value is ulong || value is ushort || value is sbyte;
        }

        /// <summary>
        /// The null check makes a missing value join as text: null + 5 is the text '5', not the
        /// number 5.
        /// </summary>
        private static object Add(object left, object right)
        {
            // A string on either side makes + join texts, as in C#.
            if (left is string || right is string || left == null || right == null)
                return ToText(left) + ToText(right);
            return ToNumber(left) + ToNumber(right);
        }

        /// <summary>
        /// Compares as dates when one side is a date, as numbers when one side is a number and the
        /// other is one or reads as one, as true/false when one side is a bool and the other reads as
        /// one; otherwise the texts are compared ordinally (case-sensitive).
        /// </summary>
        private static int Compare(object left, object right)
        {
            // Dates are tested first, so a date compared with text reads the text as a date and
            // throws if it cannot.
            if (left is DateTime || right is DateTime)
                return ToDate(left).CompareTo(ToDate(right));
            decimal l, r;
            // A number beside numeric text compares numerically, so '10' > 9 is true; '10' > '9'
            // is false, because two texts compare ordinally and '1' sorts before '9'.
            if ((IsNumber(left) || IsNumber(right)) && TryNumber(left, out l) && TryNumber(right, out r))
                return l.CompareTo(r);
            bool bl, br;
            // TryBool accepts true/false text in any case, so true = 'TRUE' holds.
            if ((left is bool || right is bool) && TryBool(left, out bl) && TryBool(right, out br))
                return bl.CompareTo(br);
            // Ordinal comparison is case-sensitive, so 'a' = 'A' is false.
            return String.CompareOrdinal(ToText(left), ToText(right));
        }

        private static bool TryNumber(object value, out decimal number)
        {
            number = 0;
            if (IsNumber(value))
            {
                number = Convert.ToDecimal(value, CultureInfo.InvariantCulture);
                return true;
            }
            // NumberStyles.Float allows a sign, surrounding spaces, a decimal point and an
            // exponent but no thousands separator: '1e3' is 1000, while '1,000' is not a number.
            return value is string && Decimal.TryParse((string)value, NumberStyles.Float, CultureInfo.InvariantCulture, out number);
        }

        private static bool TryBool(object value, out bool result)
        {
            result = false;
            if (value is bool)
            {
                result = (bool)value;
                return true;
            }
            // Only bools and the texts true and false count; 1, 0 and 'yes' do not.
            return value is string && Boolean.TryParse(((string)value).Trim(), out result);
        }

        /// <summary>
        /// Numbers in text are read as the server writes them (Utils.GetItemValue): "1234.5".
        /// </summary>
        private static decimal ToNumber(object value)
        {
            decimal number;
            if (!TryNumber(value, out number))
                throw new Exception("'" + ToText(value) + "' is not a number.");
            return number;
        }

        private static int ToInt(object value)
        {
            // Truncates toward zero, so 2.9 gives 2 and -2.9 gives -2; a value outside the int
            // range throws OverflowException.
            return (int)Math.Truncate(ToNumber(value));
        }

        private static bool ToBool(object value)
        {
            bool result;
            if (!TryBool(value, out result))
                throw new Exception("'" + ToText(value) + "' is not true or false.");
            return result;
        }

        /// <summary>
        /// Dates in text are read as the server writes them ("yyyy-MM-dd HH:mm:ss"), or else in
        /// the current culture.
        /// </summary>
        private static DateTime ToDate(object value)
        {
            if (value is DateTime)
                return (DateTime)value;
            DateTime date;
            string text = ToText(value);
            // The invariant reading comes first, so text that ToText wrote reads back the same
            // whatever the current culture is.
            if (DateTime.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, out date)
                || DateTime.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, out date))
                return date;
            throw new Exception("'" + text + "' is not a date.");
        }

        /// <summary>
        /// Text of a value as the server writes item values, so that it reads back the same.
        /// </summary>
        private static string ToText(object value)
        {
            if (value == null)
                return "";
            // A fixed 24-hour year-first pattern, so dates compared as text still sort in time
            // order.
            if (value is DateTime)
                return ((DateTime)value).ToString("yyyy-MM-dd HH:mm:ss", Utils.CI_US);
            if (value is bool)
                return (bool)value ? "true" : "false";
            // Invariant culture makes the decimal separator a dot, and decimals keep their scale:
            // 2.50 becomes '2.50'.
            return Convert.ToString(value, CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Blank or unreadable values count as 0, for fields left empty.
        /// </summary>
        private static decimal NumberOrZero(object value, CultureInfo culture)
        {
            decimal number;
            if (IsNumber(value))
                return Convert.ToDecimal(value, CultureInfo.InvariantCulture);
            // NumberStyles.Any also allows thousands separators, currency symbols and parentheses
            // for negatives in the given culture.
            if (Decimal.TryParse(ToText(value), NumberStyles.Any, culture, out number))
                return number;
            return 0;
        }

        /// <summary>
        /// Formats a number or date with a .NET format string in the current culture; text that
        /// reads as a number or date is formatted as one.
        /// </summary>
        private static string Format(object value, string format)
        {
            decimal number;
            DateTime date;
            // Numbers are tried before dates, so numeric text such as '45' is formatted as a
            // number; format('abc', 'N2') returns 'abc' unchanged.
            if (TryNumber(value, out number))
                return number.ToString(format, CultureInfo.CurrentCulture);
            // Only text that reads in the invariant culture counts as a date here, although ToDate
            // would also accept the current culture's forms.
            if (value is DateTime || (value is string && DateTime.TryParse((string)value, CultureInfo.InvariantCulture, DateTimeStyles.None, out date)))
                return ToDate(value).ToString(format, CultureInfo.CurrentCulture);
            return ToText(value);
        }
        #endregion
    }
}
