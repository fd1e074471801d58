/*
 * Exercises the core's typed collections on their own. It covers unique lists that already hold a
 * null when taking a range, a read-only dictionary wrapper, equality of default key-value pairs,
 * and two dictionaries written to and read from one stream with BinaryFormatter.
 */
using System;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyCore.V2D;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    public class CollectionTests
    {
        [Fact]
        public void UniqueListsHoldingANullTakeTheRangeOfAListWithSpareRoom()
        {
            // the source lists have more room than items: their empty slots are no items
            var types = new TypeList { IsUnique = true };
            // A null is held before AddRange; the count of 2 is that null plus the one new item,
            // so neither the null nor spare capacity in the source is added.
            types.Add(null);
            var moreTypes = new TypeList();
            moreTypes.Add(typeof(int));
            types.AddRange(moreTypes);
            Assert.Equal(2, types.Count);

            var tools = new ToolsDataList { IsUnique = true };
            tools.Add(null);
            var moreTools = new ToolsDataList();
            moreTools.Add(new ToolsData(Guid.NewGuid()));
            tools.AddRange(moreTools);
            Assert.Equal(2, tools.Count);

            var lists = new V2DObjectListCollList { IsUnique = true };
            lists.Add(null);
            var moreLists = new V2DObjectListCollList();
            moreLists.Add(new V2DObjectList());
            lists.AddRange(moreLists);
            Assert.Equal(2, lists.Count);
        }

        [Fact]
        public void AReadOnlyDictionaryRefusesAnInsert()
        {
            var lists = new BaseObjectV2DObjectListDictionary();
            var readOnly = BaseObjectV2DObjectListDictionary.ReadOnly(lists);
            // Insert through the wrapper must throw, and the wrapped dictionary must stay empty
            // afterwards.
            Assert.Throws<NotSupportedException>(() => readOnly.Insert(0, null, new V2DObjectList()));
            Assert.Equal(0, lists.Count);
        }

        [Fact]
        public void PairsWithoutAKeyCompareWithoutThrowing()
        {
            // default gives each pair type's zero value with no key set; == on two of them must
            // return true and not throw.
            Assert.True(default(BaseObjectISceneNodePair) == default(BaseObjectISceneNodePair));
            Assert.True(default(BaseObjectV2DObjectListPair) == default(BaseObjectV2DObjectListPair));
        }

        [Fact]
        public void DictionariesSurviveSerialization()
        {
            var strings = new StringObjectDictionary();
            strings.Add(new StringObjectPair("a", 1));
            var types = new TypeStringDictionary();
            types.Add(new TypeStringPair(typeof(int), "int"));
            var formatter = new BinaryFormatter();
            using (var stream = new MemoryStream())
            {
                formatter.Serialize(stream, strings);
                formatter.Serialize(stream, types);
                // The position goes back to 0, so the two Deserialize calls read the objects in
                // the order they were written.
                stream.Position = 0;
                Assert.Equal(1, ((StringObjectDictionary)formatter.Deserialize(stream))[0].Value);
                Assert.Equal("int", ((TypeStringDictionary)formatter.Deserialize(stream))[0].Value);
            }
        }
    }
}
