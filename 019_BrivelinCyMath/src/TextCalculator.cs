/*
 * Evaluates an arithmetic text expression in two passes over one shared list of items. The lexer
 * in CalculateExpression(string) splits the text at the tokens in _sign, turns the text between
 * tokens into number items, and then tags each item with its bracket depth.
 * CalculateExpression(int) reduces the last run of items at one depth to a single number, in this
 * order: powers and E notation, functions, multiplication and division, then addition, subtraction
 * and the two comparisons. Deeper groups are reduced first, so a bracketed group is already one
 * number before the operators around it are applied. Failures come back as negative codes, which
 * Calculate turns into UnknownError and 0.
 */
using System;
using System.Collections;
using System.Globalization;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Collections;

namespace Brivelin.CyMath
{
    /// <summary>
    /// 计算字符串表达式.
    /// </summary>
    public class TextCalculator
    {
        /// <summary>
        /// Codes 0 through 18 equal the indexes of their tokens in _sign, so the lexer stores the
        /// matched index directly as the item code; _unused marks items that SearchBracket deletes,
        /// and _constant marks an item holding a number.
        /// </summary>
        const int _unused = -1;
        const int _plus = 0;
        const int _minus = 1;
        const int _multiply = 2;
        const int _divide = 3;
        const int _power = 4;
        const int _openBracket = 5;
        const int _closeBracket = 6;
        const int _same = 7;
        const int _tan = 8;
        const int _cos = 9;
        const int _sin = 10;
        const int _atan = 11;
        const int _acos = 12;
        const int _asin = 13;
        const int _sqrt = 14;
        const int _pi = 15;
        const int _notsame = 16;
        const int _exponent = 17;
        const int _terminator = 18;
        const int _constant = 100;
        const double PI = 3.141592654;

        /// <summary>
        /// Working list shared by every method of an instance; the string overload clears it first,
        /// and each reduction phase edits and compacts it in place, so one instance evaluates one
        /// expression at a time.
        /// </summary>
        CalculatingItems _calculatingItems = new CalculatingItems();

        public TextCalculator()
        {
        }
        
        /// <summary>
        /// Tokens are matched in this order at each position, so "atan" is only reached when "tan"
        /// fails to match, and "/" is passed over where "/*/" matches. "#" is appended as the
        /// terminator, so the last number is still flushed.
        /// </summary>
        private static string[] _sign = {
                 "+",   "-",   "*",   "/",   "^",   "(",   ")",
                 "!^!",    "tan",    "cos",    "sin",    "atan",    "acos",    "asin", "sqrt", "π", "/*/", "E", "#"};
        
        static CultureInfo _invariantCulture = new CultureInfo(0x409);
        /// <summary>
        /// Calculate a string value expression.
        /// </summary>
        public static double Calculate(string expression, out TextCalculatorResult result)
        {
            // returns 0 for invalid expressions
            result = TextCalculatorResult.Ok;
            // A fresh instance per call gives each evaluation its own item list.
            TextCalculator tc = new TextCalculator();
             int go;
            double value = tc.CalculateExpression(expression, out go);
            // Any nonzero code from the evaluation, whatever its value, becomes UnknownError.
            if (0 != go)
            {
                result = TextCalculatorResult.UnknownError;
                return 0;
            }
            else
            {
                return value;
            }
        }

        /// <summary>
        /// Deletes every _unused item, then returns in startIndex..endIndex the last contiguous run
        /// of items whose level equals the given one. Every phase of CalculateExpression(int) calls
        /// it again first, because marking items unused and deleting them shifts the indexes of the
        /// run.
        /// </summary>
        private bool SearchBracket(int level, out int startIndex, out int endIndex)
        {
            int i = 0;
            // Walking backwards lets items be removed without skipping the one that slides into
            // the freed slot.
            for (i = _calculatingItems.Count - 1; 0 <= i; i--)
            {
                if (_unused == _calculatingItems[i].cal)
                {
                    _calculatingItems.Remove(_calculatingItems[i]);
                }
            }

            // find last item of level
            for (i = _calculatingItems.Count - 1; 0 < i; i--)
            {
                if (level == _calculatingItems[i].level)
                {
                    break;
                }
            }
            // The search above stops before index 0, so when no later item has the level, endIndex
            // is 0, and the result below is true only if item 0 itself has it. An empty list
            // leaves endIndex at -1 and startIndex at 0, which reports no run.
            endIndex = i;

            for (i = endIndex; 0 <= i; i--)
            {
                if (level != _calculatingItems[i].level)
                {
                    break;
                }
            }
            // Example: items with levels 0,1,1,1,0 searched for level 1 give endIndex 3, and the
            // walk back stops at index 0, so startIndex is 1.
            startIndex = i + 1;

            if (startIndex > endIndex)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Reduces the last run of items at the given bracket level to one number, stored in the
        /// run's first item, which then moves one level out. Returns 0 on success or a code from
        /// -10 to -16 naming the step that failed. Inner levels must be reduced before this is
        /// called, because each phase expects a number where a bracketed argument or operand stood.
        /// </summary>
        private int CalculateExpression(int level)
        {
            bool retCheck = false;
            int i, j;
            int start, end;
            double f1 = 0;
            double f2 = 0;
            double f3 = 0;
            double f4 = 0;

            // search "("..")"
            if (!SearchBracket(level, out start, out end))
            {
                // No run at this level gives -10; the checks giving -11, -12, -13 and -15 repeat
                // this after each phase.
                return -10;
            }

            // 추후에 처리하기 위해 PI 대체문자로 치환
            for (i = start; i <= end; i++)
            {
                // Turning π into a number item before any operator phase lets it act as a base,
                // argument or operand exactly like a parsed number.
                if (_pi == _calculatingItems[i].cal)
                {
                    _calculatingItems[i].cal = _constant;
                    _calculatingItems[i].constValue = Math.PI;
                }
            }


            if (!SearchBracket(level, out start, out end))
            {
                return -11;
            }

            // 거듭제곱승 계산
            for (i = start; i <= end - 2; i++)
            {
                // A number followed by ^ or E, an optional sign and a number collapses into the
                // first item, and the other items become _unused. The loop stops at end - 2, so i
                // + 2 stays inside the run.
                if (_constant == _calculatingItems[i].cal)
                {
                    if (_calculatingItems[i + 1].cal == _power)
                    {
                        int Skip = 2;
                        double nValue = 1;
                        // A sign after the operator counts only when another item follows it
                        // inside the run; a minus then negates the exponent, and Skip grows to 3
                        // to reach the number past the sign.
                        if (_calculatingItems[i + 2].cal == _minus || _calculatingItems[i + 2].cal == _plus)
                        {
                            if (i + 3 <= end)
                            {
                                if (_calculatingItems[i + 2].cal == _minus)
                                {
                                    nValue = -1;
                                }
                                Skip = 3;
                            }
                        }
                        // Nothing is folded unless a number sits where the exponent should be; the
                        // operator then stays, and a number after it later fails the addition
                        // phase with -16.
                        if (_calculatingItems[i + Skip].cal == _constant)
                        {
                            f1 = 0;
                            // The power is computed as exp(ln(base) * exponent), so 2 ^ 3 gives
                            // exp(0.693 * 3) = 8; a base no larger than 1e-10 in magnitude skips
                            // Math.Log and yields 0.
                            if (Util.Abs(_calculatingItems[i].constValue) > 0.0000000001)
                            {
                                f3 = Math.Log(_calculatingItems[i].constValue);
                                f4 = _calculatingItems[i + Skip].constValue * nValue;
                                f1 = Math.Exp(f3 * f4);
                            }
                            else
                            {
                                // 정상적인 경우는 아니나 N/A는 오류를 일으키므로
                                f1 = 0;
                            }
                            _calculatingItems[i].constValue = f1;
                            // The operator and exponent items are marked _unused, plus the sign
                            // item when Skip is 3; SearchBracket deletes them before the next
                            // phase.
                            _calculatingItems[i + 1].cal = _unused;
                            _calculatingItems[i + 2].cal = _unused;
                            if (Skip == 3)
                            {
                                _calculatingItems[i + 3].cal = _unused;
                            }
                        }
                    }
                    // E scales the number by a power of ten: 1.5 E -3 gives 1.5 * exp(ln(10) * -3)
                    // = 0.0015. When the ^ branch has just fired, item i + 1 is already _unused,
                    // so at most one branch acts on a number.
                    if (_calculatingItems[i + 1].cal == _exponent)
                    {
                        int Skip = 2;
                        double nValue = 1;
                        if (_calculatingItems[i + 2].cal == _minus || _calculatingItems[i + 2].cal == _plus)
                        {
                            if (i + 3 <= end)
                            {
                                if (_calculatingItems[i + 2].cal == _minus)
                                {
                                    nValue = -1;
                                }
                                Skip = 3;
                            }
                        }
                        if (_calculatingItems[i + Skip].cal == _constant)
                        {
                            f3 = Math.Log(10);
                            f4 = _calculatingItems[i + Skip].constValue * nValue;
                            f2 = Math.Exp(f3 * f4);
                            f1 = _calculatingItems[i].constValue * f2;
                            _calculatingItems[i].constValue = f1;
                            _calculatingItems[i + 1].cal = _unused;
                            _calculatingItems[i + 2].cal = _unused;
                            if (Skip == 3)
                            {
                                _calculatingItems[i + 3].cal = _unused;
                            }
                        }
                    }
                }
            }

            if (!SearchBracket(level, out start, out end))
            {
                return -12;
            }


            // 함수계산
            for (i = start; i <= end; i++)
            {
                // Functions act only when the next item is already a number, which holds for a
                // bracketed argument once its inner level was reduced; otherwise the function item
                // is left as it is. nCheck is false at the end of the list.
                bool nCheck;
                int next = i + 1;
                if (next < _calculatingItems.Count)
                {
                    nCheck = (_calculatingItems[next].cal == _constant);
                }
                else
                    nCheck = false;

                // Each case stores the result in the function item, turns that item into a number
                // and marks the argument _unused.
                switch (_calculatingItems[i].cal)
                {
                    case _tan:
                        if (!nCheck)
                        {
                            continue;
                        }
                        // Arguments of tan, cos and sin are read in degrees: sin 30 works on 30 *
                        // π / 180, about 0.5236.
                        f2 = _calculatingItems[i + 1].constValue * Math.PI / 180;
                        // When Util.Cos of the angle is below 1e-7 in magnitude, tan gives 1e10
                        // instead of calling Math.Tan.
                        if (Util.Abs(Util.Cos(f2)) < 0.0000001)
                        {
                            f1 = 10000000000;
                        }
                        else
                        {
                            f1 = Math.Tan(f2);
                        }
                        _calculatingItems[i].constValue = f1;
                        _calculatingItems[i].cal = _constant;
                        _calculatingItems[i + 1].cal = _unused;
                        break;
                    case _cos:
                        if (!nCheck)
                        {
                            continue;
                        }
                        f2 = _calculatingItems[i + 1].constValue * Math.PI / 180;
                        f1 = Util.Cos(f2);

                        _calculatingItems[i].constValue = f1;
                        _calculatingItems[i].cal = _constant;
                        _calculatingItems[i + 1].cal = _unused;
                        break;
                    case _sin:
                        if (!nCheck)
                        {
                            continue;
                        }
                        f2 = _calculatingItems[i + 1].constValue * Math.PI / 180;
                        f1 = Util.Sin(f2);

                        _calculatingItems[i].constValue = f1;
                        _calculatingItems[i].cal = _constant;
                        _calculatingItems[i + 1].cal = _unused;
                        break;
                    case _sqrt:
                        if (!nCheck)
                        {
                            continue;
                        }
                        f1 = Math.Sqrt(_calculatingItems[i + 1].constValue);

                        _calculatingItems[i].constValue = f1;
                        _calculatingItems[i].cal = _constant;
                        _calculatingItems[i + 1].cal = _unused;
                        break;
                    case _atan:
                        if (!nCheck)
                        {
                            continue;
                        }
                        // The inverse functions compute only for an argument above 1e-6 in
                        // magnitude and convert the radians to degrees, so atan 1 gives 45.
                        if (Util.Abs(_calculatingItems[i + 1].constValue) > 0.000001)
                        {
                            f1 = Math.Atan(_calculatingItems[i + 1].constValue) * 180 / Math.PI;
                        }

                        _calculatingItems[i].constValue = f1;
                        _calculatingItems[i].cal = _constant;
                        _calculatingItems[i + 1].cal = _unused;
                        break;
                    case _acos:
                        if (!nCheck)
                        {
                            continue;
                        }
                        if (Util.Abs(_calculatingItems[i + 1].constValue) > 0.000001)
                        {
                            f1 = Math.Acos(_calculatingItems[i + 1].constValue) * 180 / Math.PI;
                        }

                        _calculatingItems[i].constValue = f1;
                        _calculatingItems[i].cal = _constant;
                        _calculatingItems[i + 1].cal = _unused;
                        break;
                    case _asin:
                        if (!nCheck)
                        {
                            continue;
                        }
                        if (Util.Abs(_calculatingItems[i + 1].constValue) > 0.000001)
                        {
                            f1 = Math.Asin(_calculatingItems[i + 1].constValue) * 180 / Math.PI;
                        }

                        _calculatingItems[i].constValue = f1;
                        _calculatingItems[i].cal = _constant;
                        _calculatingItems[i + 1].cal = _unused;
                        break;
                }
            }

            if (!SearchBracket(level, out start, out end))
            {
                return -13;
            }

            // 곱하기 나누기 계산
            for (i = start + 1; i <= end; i++)
            {
                // This phase runs left to right from start + 1, because each operator needs the
                // number before it; f2 carries the sign of any + or - items that stand between an
                // operator and its operand.
                f2 = 1;
                int curMark = _calculatingItems[i].cal;
                switch (curMark)
                {
                    case _multiply:
                    case _divide:
                        // A chain such as 6 * 2 / 3 is folded into f1 in one pass of the inner
                        // loop, and the result is written back into the number before the first
                        // operator.
                        if (_constant == _calculatingItems[i - 1].cal)
                        {
                            f1 = _calculatingItems[i - 1].constValue;
                            int skipped = 0;

                            j = i;
                            while (j <= end)
                            {
                                int nSkip = 2;
                                // nSkip counts the operator plus its operand; when signs stand
                                // between them, the scan below widens nSkip over them and flips f2
                                // for each minus, so 6 * - 2 gives nSkip 3, f2 -1 and f1 -12.
                                bool nCheck = (_calculatingItems[j + 1].cal == _constant);
                                if (!nCheck)
                                {
                                    for (int k = j + 1; k <= end && !nCheck; k++)
                                    {
                                        if (_plus == _calculatingItems[k].cal || _minus == _calculatingItems[k].cal)
                                        {

                                            nCheck = (_calculatingItems[k + 1].cal == _constant);

                                            if (_minus == _calculatingItems[k].cal)
                                            {
                                                f2 *= -1;
                                            }
                                            if (_plus == _calculatingItems[k].cal)
                                            {
                                                f2 *= 1;
                                            }
                                            nSkip = k - j + 2;  // (2...)
                                            continue;
                                        }
                                        break;
                                    }
                                }
                                if (!nCheck)
                                {
                                    // An operator with no number after it, either directly or past
                                    // signs, gives -14.
                                    return -14;
                                }

                                if (_multiply == _calculatingItems[j].cal)
                                {
                                    f1 *= _calculatingItems[j + nSkip - 1].constValue * f2;
                                    f2 = 1;
                                }
                                else if (_divide == _calculatingItems[j].cal)
                                {
                                    // A divisor within 1e-9 of zero gives 1e10 with the pending
                                    // sign instead of a division.
                                    if (Util.Abs(_calculatingItems[j + nSkip - 1].constValue) > 0.000000001)
                                    {
                                        f1 /= _calculatingItems[j + nSkip - 1].constValue * f2;
                                    }
                                    else
                                    {
                                        f1 = 10000000000 * f2;
                                    }
                                    f2 = 1;
                                }

                                // The operator, any signs and the operand are marked _unused,
                                // while the running result stays in the number before the chain.
                                for (int k = j; k < j + nSkip; k++)
                                {
                                    _calculatingItems[k].cal = _unused;
                                }

                                j += nSkip;
                                // The chain continues only while the next item is another * or /;
                                // skipped grows only then, so i += skipped moves the outer loop
                                // past the items the chain consumed.
                                if (_multiply != _calculatingItems[j].cal && _divide != _calculatingItems[j].cal)
                                {
                                    break;
                                }

                                skipped += nSkip;
                            }

                            _calculatingItems[i - 1].constValue = f1;
                            i += skipped;
                        }
                        break;
                }
            }

            // 더하기 빼기 계산
            if (!SearchBracket(level, out start, out end))
            {
                return -15;
            }

            // What is left is numbers and operator items, read left to right; lastMark holds the
            // last operator seen and starts as _plus, so the first number is added to 0.
            f1 = 0;
            j = 0;
            int lastMark = 0;
            for (i = start; i <= end; i++)
            {
                if (_constant == _calculatingItems[i].cal)
                {
                    f2 = _calculatingItems[i].constValue;
                    if (_plus == lastMark)
                    {
                        f1 += f2;
                    }
                    else if (_minus == lastMark)
                    {
                        f1 -= f2;
                    }
                    else if (_same == lastMark)
                    {
                        if (0.0001 > Util.Abs(f1 - f2))
                        {
                            f1 = 1;
                        }
                        else
                        {
                            f1 = 0;
                        }
                    }

                    else if (_notsame == lastMark)
                    {
                        if (0.0001 > Util.Abs(f1 - f2))
                        {
                            f1 = 0;
                        }
                        else
                        {
                            f1 = 1;
                        }
                    }
                    else if (_closeBracket != lastMark && _openBracket != lastMark)
                    {
                        return -16;
                    }
                    j++;
                }
                else if (_openBracket != _calculatingItems[i].cal)
                {
                    lastMark = _calculatingItems[i].cal;
                }
            }
            // With at least one number, the run's first item, often the "(" of the group, becomes
            // the total; a run without numbers keeps its first item unchanged.
            if (0 < j)
            {
                _calculatingItems[start].cal = _constant;
                _calculatingItems[start].constValue = f1;
            }
            // Lowering the level joins the result to the enclosing run, where the call for that
            // level finds it.
            if (0 < _calculatingItems[start].level)
            {
                // 껍질 벗기기
                _calculatingItems[start].level--;
            }

            for (i = start + 1; i <= end; i++)
            {
                _calculatingItems[i].cal = _unused;	// 사용하지 않음에 표시
            }
            // This call deletes the items just marked unused, which leaves the top-level result at
            // index 0 for the string overload; its return value is not used.
            retCheck = SearchBracket(level, out start, out end);
            return 0;
        }

        /// <summary>
        /// Parses the text found between two tokens as a double. On any failure it returns false,
        /// writes a console message or logs the stack trace, and leaves outVal as it was; the lexer
        /// then adds no number for that text.
        /// </summary>
        private bool StringCheck(string input, ref double outVal)
        {
            try
            {
                outVal = Convert.ToDouble(input, _invariantCulture);
                return true;
            }
            catch (OverflowException)
            {
                Console.WriteLine("The string is outside the range of a Double.");
                return false;
            }
            catch (FormatException)
            {
                Console.WriteLine("The string is not in a recognized format.");
                return false;
            }
            catch (ArgumentException)
            {
                Console.WriteLine("The value parameter is not one of the recognized Boolean values");
                return false;
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                return false;
            }
        }
        
        /// <summary>
        /// Lexes the text into _calculatingItems, assigns bracket levels, reduces every recorded
        /// bracket level from the last one back, then level 0, and returns item 0's value. result
        /// is 0 on success; 1 for a two-character text starting with '.'; -1 for no parsed number
        /// or any exception; -2 for no items; -3 for unbalanced brackets; otherwise the code from
        /// CalculateExpression(int).
        /// </summary>
        private double CalculateExpression(string expression, out int result)
        {
            result = 0;
            _calculatingItems.Clear();

            try
            {
                bool retCheck = false;
                int findIndex, sign, i, itemCount;
                int openBrackets = 0, constants = 0;
                int oldIndex = 0;
                double findVal = 0;

                // Commas are turned into '.', so "1,5" is read as 1.5.
                string inputStr = expression.Replace(',', '.') + _sign[_terminator];

                itemCount = inputStr.Length;
                // special case .<n>
                if (3 == itemCount)
                {
                    // Only a two-character text such as ".5", three characters with the
                    // terminator, is rejected here, with code 1.
                    switch (inputStr[0])
                    {
                        case '.':
                            result = 1;
                            return 0;
                    }
                }
                // 하나씩 스캔하면서 진행(어휘분석)
                findIndex = 0;
                // At each position every token is tried in _sign order. On the first match, the
                // text since the previous token is flushed as a number, the token is added as an
                // item, and scanning resumes after it. A character that matches no token only
                // advances findIndex and ends up in the next number's text.
                while (findIndex < itemCount)
                {
                    retCheck = false;
                    for (sign = 0; sign < _sign.Length; sign++)
                    {
                        if (findIndex + _sign[sign].Length <= itemCount)
                        {
                            // Matching is case-insensitive, so "e" also means exponent and "SIN"
                            // means sin. "/" gives way to "/*/", which starts with it.
                            if (0 == string.Compare(inputStr, findIndex, _sign[sign], 0, _sign[sign].Length, true)
                                && !(_divide == sign && 0 == string.Compare(inputStr, findIndex, _sign[_notsame], 0, _sign[_notsame].Length, true)))
                            {
                                TextCalculator.CalculatingItem calItem;

                                // parse constant
                                if (0 < findIndex)
                                {
                                    // Text between tokens that StringCheck cannot parse, such as
                                    // letters, adds no item, and an empty gap is not parsed at
                                    // all.
                                    i = findIndex - oldIndex;
                                    if (0 < i)
                                    {
                                        string tempString = inputStr.Substring(oldIndex, i);

                                        if (StringCheck(tempString, ref findVal))
                                        {
                                            calItem = new TextCalculator.CalculatingItem();
                                            calItem.cal = _constant;
                                            calItem.constValue = findVal;
                                            int retVal;
                                            retVal = _calculatingItems.Add(calItem);
                                            constants++;
                                        }
                                    }
                                }

                                // check "-" type
                                if (1 == sign || 0 == sign)
                                {
                                    // A run of + and - characters directly after this one folds
                                    // into a single sign: each '-' flips it and each '+' keeps it,
                                    // so "5--3" gives the items 5, + and 3. findIndex moves over
                                    // each folded character, so oldIndex below lands after the
                                    // whole run.
                                    for (i = findIndex + 1; i < itemCount; i++)
                                    {
                                        if ('-' == inputStr[i])
                                        {
                                            if (1 == sign)
                                            {
                                                sign = 0;
                                            }
                                            else if (0 == sign)
                                            {
                                                sign = 1;
                                            }
                                            findIndex++;
                                        }
                                        else if ('+' == inputStr[i])
                                        {
                                            if (1 == sign)
                                            {
                                                sign = 1;
                                            }
                                            else if (0 == sign)
                                            {
                                                sign = 0;
                                            }
                                            findIndex++;
                                        }
                                        else
                                        {
                                            break;
                                        }
                                    }
                                }
                                oldIndex = findIndex + _sign[sign].Length;
                                findIndex += _sign[sign].Length;

                                // parse arithmetic, brackets
                                calItem = new TextCalculator.CalculatingItem();
                                // The item code is the matched index in _sign, possibly changed by
                                // the folding above.
                                calItem.cal = sign;

                                int retVal2;

                                retVal2 = _calculatingItems.Add(calItem);

                                retCheck = true;
                                sign = _sign.Length;
                                break;
                            }
                        }
                    }
                    if (!retCheck)
                    {
                        findIndex++;
                    }
                }

                // -1 when no number was parsed at all; operator items alone are not enough.
                if (1 > constants)
                {
                    result = -1;
                }
                if (0 != result)
                {
                    return 0;
                }
                if (1 > _calculatingItems.Count)
                {
                    result = -2;
                }
                if (0 != result)
                {
                    return 0;
                }

                // set bracket level
                Brivelin.CyMath.Collections.IntegerCollection levelList = new IntegerCollection();

                // levelList starts with 0 and gains one entry per "(" holding the depth that
                // bracket opens, so "(1+(2))+(3)" gives 0, 1, 2, 1.
                int retValX = levelList.Add(0);       // default "0"

                findIndex = 0;
                // Each "(" takes the depth it opens and each ")" the depth it closes, so a group's
                // brackets share its level; the last item, the terminator, stays at level 0.
                while (findIndex < _calculatingItems.Count - 1)
                {
                    if (_calculatingItems[findIndex].cal == _openBracket)
                    {
                        openBrackets++;
                        int j1 = levelList.Add(openBrackets);
                    }
                    _calculatingItems[findIndex].level = openBrackets;
                    if (_calculatingItems[findIndex].cal == _closeBracket)
                    {
                        openBrackets--;
                    }
                    findIndex++;
                }
                // -3 when the counts of "(" and ")" differ.
                if (0 != openBrackets)
                {
                    result = -3;
                }
                if (0 != result)
                {
                    return 0;
                }

                // Entries are taken from last to first, skipping entry 0, and each call reduces
                // the last run at that depth. Deeper groups and groups further right are therefore
                // reduced before the group that encloses them: for "(1+(2))+(3)" the order is (3),
                // (2), then (1+2), and the call below then reduces level 0.
                for (findIndex = levelList.Count - 1; 0 < findIndex; findIndex--)
                {
                    result = CalculateExpression(levelList[findIndex].Value);

                    if (0 != result)
                    {
                        // Codes from the level reduction are all below 10, so they are offset by
                        // 100 times the entry index: -14 at entry 2 becomes -214.
                        if (10 > result)
                        {
                            result = result - findIndex * 100;
                        }
                        return 0;
                    }
                }

                result = CalculateExpression(0);
                if (0 != result)
                {
                    return 0;
                }

                // After the top-level reduction, the compacted list starts with the result; any
                // other first item gives 0 while result stays 0.
                if (_calculatingItems[0].cal == _constant)
                {
                    return _calculatingItems[0].constValue;
                }
                else
                {
                    return 0;
                }
            }
            catch (Exception e)
            {
                // Any exception during lexing or reduction gives code -1, and its stack trace is
                // logged.
                result = -1;
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                return 0;
            }
        }

        /// <summary>
        /// One lexed item: cal holds a token code from _sign, _constant for a number, or _unused
        /// once consumed; level is the bracket depth; constValue has meaning only for numbers.
        /// </summary>
        private class CalculatingItem
        {
            public int cal = -1;
            public int level = 0;
            public double constValue = 0;
        }


        /// <summary>
        /// 계산할 항목 큐		(입력순)
        /// </summary>
        private class CalculatingItems : System.Collections.CollectionBase
        {
            public CalculatingItems()
            {
            }
            public int Add(TextCalculator.CalculatingItem item)
            {
                return List.Add(item);
            }

            public int IndexOf(TextCalculator.CalculatingItem item)
            {
                return List.IndexOf(item);
            }

            /// <summary>
            /// Removes by reference, because CalculatingItem does not override Equals;
            /// SearchBracket relies on this to delete the exact item it found at an index.
            /// </summary>
            public void Remove(TextCalculator.CalculatingItem item)
            {
                List.Remove(item);
            }
            /// <summary>
            /// The getter casts the stored object back; an index outside the list throws, and the
            /// string overload's catch turns that into code -1.
            /// </summary>
            public TextCalculator.CalculatingItem this[int Index]
            {
                get
                {
                    return (TextCalculator.CalculatingItem)List[Index];
                }
                set
                {
                    List[Index] = value;
                }
            }
        }
    }
}
