/*
 * Tests the conversion of "<#F>"-separated text groups, whose first six characters are the numeric
 * type. One test checks the encoded card zone and its read-back through Databloc, and one checks
 * the split into SSVBloc fields.
 */
using System;
using LordeRia;
using Xunit;

public class DataBlocTests {
    [Fact]
    public void AGroupGivenAsTextGoesToTheCardZoneAndBack() {
        string longChamp = new string('x', 300);
        // "001234" is type 1234, followed by three fields: "AB", an empty one and 300 characters.
        Databloc bloc = Tools.PRIVE_SSVBuffer2Databloc("001234<#F>AB<#F><#F>" + longChamp + "<#F>", 0);

        string zone = bloc.GetCalculatedBloc();
        // The type is written on two bytes, high first: 0x04D2 = 4×256 + 210 = 1234.
        Assert.Equal(0x04, zone[0]);
        Assert.Equal(0xD2, zone[1]);
        // 3 bytes for "AB", 1 for the empty field, 3 + 300 for the long one: 307 = 0x0133 on two bytes.
        Assert.Equal(new[] { (char)0x82, (char)0x01, (char)0x33 }, zone.Substring(2, 3).ToCharArray());

        // Reading starts at offset 2 past two filler characters, and the trailing "suite" is not
        // counted in the block length.
        Databloc relu = new Databloc("??" + zone + "suite", 2);
        Assert.Equal(1234, relu.GetNumType());
        Assert.Equal(3, relu.GetFieldsCount());
        Assert.Equal("AB", relu.GetField(0));
        Assert.Equal("", relu.GetField(1));
        Assert.Equal(longChamp, relu.GetField(2));
        Assert.Equal((uint)zone.Length, relu.GetBlocLen());
    }

    [Fact]
    public void AGroupWithoutANumericTypeIsRefused() {
        // A group whose first six characters are not digits gives null.
        Assert.Null(Tools.PRIVE_SSVBuffer2Databloc("AB1234<#F>x<#F>", 0));
    }

    [Fact]
    public void ACardBlockIsSplitOnTheSeparators() {
        // The trailing spaces after the last separator do not make a fourth field.
        Structures_publiques_services.SSVBloc bloc = Tools.SSVBuffer2Bloc("000101<#F>0199<#F><#F>DURAND<#F>    ");
        Assert.Equal(101, bloc.Type);
        Assert.Equal(3, bloc.FieldsCount);
        Assert.Equal(new[] { "0199", "", "DURAND" }, bloc.Fields);
    }
}
