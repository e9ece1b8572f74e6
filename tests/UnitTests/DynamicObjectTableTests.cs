/*
 * Checks that a key stored in DynamicObjectTable appears as a TypeDescriptor property, reads and
 * writes the same value as the indexer, and raises PropertyChanged with that key when set.
 */
using System.Collections.Generic;
using System.ComponentModel;
using RennoVex.Core;
using Xunit;

namespace UnitTests
{
    public class DynamicObjectTableTests
    {
        [Fact]
        public void KeysBindAsProperties()
        {
            var table = new DynamicObjectTable();
            table["RuntimeSettings"] = "x";
            var changed = new List<string>();
            // Attached after the first indexer write, so only the descriptor's write is recorded.
            table.PropertyChanged += (s, e) => changed.Add(e.PropertyName);

            PropertyDescriptor prop = TypeDescriptor.GetProperties(table)["RuntimeSettings"];
            Assert.NotNull(prop);
            Assert.Equal("x", prop.GetValue(table));
            prop.SetValue(table, "y");
            Assert.Equal("y", table["RuntimeSettings"]);
            Assert.Equal(new[] { "RuntimeSettings" }, changed);
        }
    }
}
