/*
 * Unsigned bit flags, one bit per member, with no named zero value.
 */
using System;

namespace Brivelin.CyCore.Measurement
{
  [Flags]
  public enum MeasureFlags:uint
  {
    MeterAndCentimeter = 1,
    ShowMeasureUnit  = 1<<1,
    UseGlobalUnit     = 1<<2   
  }
}
