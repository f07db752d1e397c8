/*
 * Checks that Helpers.QueryBuilder drops null, empty and whitespace-only values, URL-encodes the
 * rest with '+' for spaces and "%26" for '&', keeps input order and prefixes '?'.
 */
using System.Collections.Generic;
using GallaLia;
using Xunit;

namespace GallaLia.Tests
{
    public class HelpersTests
    {
        [Fact]
        public void QueryBuilderLeavesOutNullEmptyAndBlankValuesAndEncodesTheRest()
        {
            var query = Helpers.QueryBuilder(new[]
            {
                new KeyValuePair<string, object>("name", "Pat & Lee"),
                new KeyValuePair<string, object>("missing", null),
                new KeyValuePair<string, object>("empty", ""),
                new KeyValuePair<string, object>("blank", "   "),
                new KeyValuePair<string, object>("count", 3),
            });

            Assert.Equal("?name=Pat+%26+Lee&count=3", query);
        }
    }
}
