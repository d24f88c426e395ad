/*
 * Tests ExpEvaluator through formulas, each run by a new instance: precedence, text joining,
 * comparisons that convert text, short-circuit booleans, date, text, number and conditional
 * functions, EvalHelper functions and error messages. Numeric results come back as decimal.
 */
using System;
using System.Globalization;
using System.Threading;
using BELRELIO.PowerWebForms;
using BELRELIO.PowerWebForms.ExpressionEvaluator;
using Xunit;

namespace BELRELIO.PowerWebForms.Tests
{
    /// <summary>The formula language of designs and layout conditions.</summary>
    public class ExpEvaluatorTests
    {
        private static object Eval(string formula)
        {
            return new ExpEvaluator().Eval(formula);
        }

        [Theory]
        [InlineData("(2 + 3) * 4", 20)]
        [InlineData("10 - 4 - 3", 3)]
        [InlineData("-2 * 3 + 10 / 4 % 2", -5.5)]
        public void ArithmeticFollowsPrecedence(string formula, double expected)
        {
            // The double from InlineData is cast to decimal to match the result. Trace of the
            // third case: -2 * 3 = -6, 10 / 4 = 2.5, 2.5 % 2 = 0.5, and -6 + 0.5 = -5.5.
            Assert.Equal((decimal)expected, Eval(formula));
        }

        [Fact]
        public void PlusJoinsTextAndAmpersandJoinsAnything()
        {
            // & binds looser than +: 10 + 2 gives 12, and the two texts join to "O'Neil: ", with
            // the doubled quote read as one; then & appends 12.
            Assert.Equal("O'Neil: 12", Eval("'O''Neil' + \": \" & 10 + 2"));
        }

        [Theory]
        [InlineData("'abc' <> 'Abc'", true)]
        [InlineData("'9' < 10", true)]
        [InlineData("'2024-03-05 00:00:00' >= date(2024, 3, 6)", false)]
        [InlineData("true != 'false'", true)]
        public void ComparisonsReadTextAsTheOtherSidesType(string formula, bool expected)
        {
            // Text takes the type of the other side (number, date or boolean), while text against
            // text keeps case, so abc differs from Abc.
            Assert.Equal(expected, (bool)Eval(formula));
        }

        [Theory]
        [InlineData("not 1 > 2 and ('a' = 'a' || false)", true)]
        [InlineData("!true && true or true", true)]
        [InlineData("false and 1 / 0 = 1", false)]
        public void BooleanOperatorsBindAndShortCircuit(string formula, bool expected)
        {
            // 1 / 0 would throw, so a false result in the third case shows that and skips its
            // right side when the left is false.
            Assert.Equal(expected, (bool)Eval(formula));
        }

        [Fact]
        public void DateFunctions()
        {
            Assert.Equal(new DateTime(2024, 2, 29), Eval("addmonths(date(2024, 1, 31), 1)"));
            Assert.Equal(new DateTime(2025, 2, 28), Eval("ADDYEARS(adddays('2024-02-28 00:00:00', 1), 1)"));
            Assert.Equal(2024m + 3 + 5, Eval("year('2024-03-05 10:00:00') + month('2024-03-05') + day('2024-03-05')"));
            Assert.True((bool)Eval("today() <= now() and now() < adddays(today(), 1)"));
        }

        [Fact]
        public void TextFunctions()
        {
            // mid counts from zero, takes the rest when no length is given and gives empty text
            // past the end; part below also counts its pieces from zero.
            Assert.Equal("bcd|ef|", Eval("mid('abcdef', 1, 3) + '|' + mid('abcdef', 4) + '|' + mid('ab', 5)"));
            Assert.Equal(3m, Eval("len(trim('  abc '))"));
            Assert.Equal("ABC abc Hello World", Eval("ucase('aBc') + ' ' + lcase('aBc') + ' ' + wcase('hELLO world')"));
            Assert.Equal("1;2;3", Eval("replace('1,2,3', ',', ';')"));
            Assert.Equal("b|", Eval("part('a;b;c', ';', 1) + '|' + part('a;b;c', ';', 3)"));
        }

        [Fact]
        public void NumberFunctionsUseTheFormCulture()
        {
            CultureInfo culture = Thread.CurrentThread.CurrentCulture;
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            try
            {
                // int rounds down (-2.5 to -3) and round takes 2.345 up to 2.35, not to the even
                // digit; nn reads German separators, nnus US ones, and both read empty text as 0.
                Assert.Equal(-3m, Eval("int(-2.5)"));
                Assert.Equal(2.35m, Eval("round(2.345, 2)"));
                Assert.Equal(1234.5m + 1234.5m + 0, Eval("nn('1.234,5') + nnus('1,234.5') + nn('')"));
                Assert.Equal("1234,50 0,0", Eval("format('1234.5', '0.00') + ' ' + nnf('x', '0.0')"));
                Assert.Equal("05.03.2024", Eval("format(date(2024, 3, 5), 'dd.MM.yyyy')"));
                decimal random = (decimal)Eval("rnd()");
                Assert.InRange(random, 0m, 1m);
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = culture;
            }
        }

        [Fact]
        public void ConditionalFunctionsGiveTheirTypeAndEvaluateOneBranch()
        {
            // Only the chosen branch runs, as the 1 / 0 branches show, and its value is converted
            // to the function's type: number, date or text.
            Assert.Equal(2m, Eval("ifn(1 > 2, 1 / 0, '2')"));
            Assert.Equal(new DateTime(2024, 1, 2), Eval("ifd(true, '2024-01-02', 1 / 0)"));
            Assert.Equal("2", Eval("IfS(false, 1, 2)"));
        }

        [Fact]
        public void EvalHelperMethodsAreCallableByName()
        {
            ExpEvaluator evaluator = new ExpEvaluator();
            evaluator.AddExtraFunctions(new EvalHelper() { ParentListName = "Orders", InViewMode = true });
            Assert.True((bool)evaluator.Eval("viewmode() and ParentList() = 'Orders'"));
        }

        [Theory]
        [InlineData("1 +", "Unexpected 'end of formula' at position 4")]
        [InlineData("(1", "Expected ')'")]
        [InlineData("'abc", "Unterminated string")]
        [InlineData("1 $ 2", "Unexpected character '$'")]
        [InlineData("Status = 1", "Unknown name 'Status'")]
        [InlineData("foo(1)", "Unknown function 'foo'")]
        [InlineData("mid('a')", "expects 2 or 3 argument(s)")]
        [InlineData("'abc' * 2", "'abc' is not a number")]
        public void MalformedFormulaThrowsClearMessage(string formula, string message)
        {
            // xUnit's Throws needs the exact type, so each error is expected as a plain Exception
            // with the given text in its message.
            Exception error = Assert.Throws<Exception>(() => Eval(formula));
            Assert.Contains(message, error.Message);
        }
    }
}
