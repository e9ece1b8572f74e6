/*
 * Validates a comma-separated list of integers, needing at least a set count of items, each inside
 * a minimum and maximum.
 */
using System.Collections.Generic;
using System.Linq;

namespace WmuxDALImpl.BulkConfig
{
    internal class ValidateCommaSeparatedMaxOfEachOne : EmptyValueValidation
    {
        private readonly int _num;
        private readonly int _max;
        private readonly int _min;
        public ValidateCommaSeparatedMaxOfEachOne(int num, int min, int max)
        {
            _num = num;
            _max = max;
            _min = min;

        }
        public override void Validate(string mibValue)
        {
            // Any error from the base empty-value check ends validation here.
            base.Validate(mibValue);

            if (!string.IsNullOrEmpty(_errorDescription))
            {
                return;
            }

            string[] commadelmited = mibValue.Split(',');
            // More items than _num are accepted; only too few fail.
            if (commadelmited.Count() < _num)
            {
                _errorDescription = "Not enough parameters";
                return;
            }

            List<int> numbers = new List<int>();
            foreach (var numberString in commadelmited)
            {
                int number;
                // Stops at the first part that is not an integer, so only that part is named in
                // the message.
                if (!(int.TryParse(numberString, out number)))
                {
                    _errorDescription = _errorDescription = string.Format("Value {0} is not numeric", numberString);
                    break;
                }
                numbers.Add(number);
            }


            if (!string.IsNullOrEmpty(_errorDescription))
            {
                return;
            }

            // A value equal to _max or _min passes; only values past them fail.
            if (numbers.Any(a => a > _max))
            {
                _errorDescription = _errorDescription = string.Format("Value should be less than {0}", _max);
            }

            // When values break both limits, this message replaces the maximum one: "5,70,-3" with
            // min 0 and max 64 reports "greater than 0".
            if (numbers.Any(a => a < _min))
            {
                _errorDescription = _errorDescription = string.Format("Value should be greater than {0}", _min);
            }

        }
    }
}
