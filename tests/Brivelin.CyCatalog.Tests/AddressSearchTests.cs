/*
 * Runs address searches against the catalog in the build output folder. Each test first starts
 * IOManager and GlobalConfig from there, then reads through AddressDataHandler, mostly with
 * filters from ByName. The expected names and counts are those of that catalog's two addresses and
 * two occupation groups.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Brivelin.CyCatalog.Addresses;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;
using Xunit;

public class AddressSearchTests
{
    /// <summary>
    /// Starts IOManager and GlobalConfig on the catalog of the output folder, as the programs do
    /// from the run folder.
    /// </summary>
    private static void StartOnShippedCatalog()
    {
        // The config is read relative to the working folder, so the working folder is set to the
        // output folder first.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory;
        IOManager.Initialize();
        GlobalConfig.ReadExeConfigFile();
    }

    private static AddressDataFilter ByName(string name)
    {
        AddressDataFilter filter = new AddressDataFilter();
        filter.Name = name;
        // All keeps a name-only filter from narrowing by postal code.
        filter.PostalCodeSearchOptions = PostalCodeSearchOption.All;
        return filter;
    }

    [Fact]
    public void SearchFindsAnAddressByNameAndNoneForAnUnknownName()
    {
        StartOnShippedCatalog();
        AddressDataHandler handler = new AddressDataHandler();

        // The lowercase term finds the record whose company is "Baumann Planung", so the name
        // match ignores case and covers the company.
        List<AddressData> found = handler.ReadFilteredAddressData(ByName("baumann"));
        Assert.Single(found);
        Assert.Equal("Baumann Planung", found[0].Company);
        Assert.Equal("Muenchen", found[0].Town);
        // The occupation group's occupation is resolved through BT_Einstellungen.xml.
        Assert.Equal("Architect", found[0].BusinessesInfo.Name);

        Assert.Empty(handler.ReadFilteredAddressData(ByName("Nobody")));
    }

    [Fact]
    public void NameSearchAlsoMatchesFirstNameAndCompany()
    {
        StartOnShippedCatalog();
        AddressDataHandler handler = new AddressDataHandler();
        Assert.Equal("Keller", Assert.Single(handler.ReadFilteredAddressData(ByName("jonas"))).Name);
        Assert.Equal("Keller", Assert.Single(handler.ReadFilteredAddressData(ByName("Dachbau"))).Name);
    }

    [Fact]
    public void PostalCodeRangeKeepsOnlyAddressesInside()
    {
        StartOnShippedCatalog();
        // An empty name leaves only the postal code range to narrow the result; between 70000 and
        // 79999 a single address, in Stuttgart, remains.
        AddressDataFilter filter = ByName("");
        filter.PostalCodeSearchOptions = PostalCodeSearchOption.LowerUpperLimit;
        filter.PostalCodeMin = "70000";
        filter.PostalCodeMax = "79999";
        List<AddressData> found = new AddressDataHandler().ReadFilteredAddressData(filter);
        Assert.Equal("Stuttgart", Assert.Single(found).Town);
    }

    [Fact]
    public void AllAddressesAndTheOccupationGroupsAreRead()
    {
        StartOnShippedCatalog();
        AddressDataHandler handler = new AddressDataHandler();
        Assert.Equal(2, handler.ReadAddressData().Count);
        List<BusinessSegmentInfo> groups = handler.GetBusinessSegments();
        Assert.Equal(2, groups.Count);
        Assert.Contains(groups, g => g.ID == "2" && g.Name == "Roofer");
    }
}
