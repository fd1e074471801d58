/*
 * Lays out stair steps along a staircase's left walking-line curve in zones, then carries that
 * layout across to the other curves. WinderDistributor keeps the center, left and right curves and
 * a list of WinderZone objects. The zones are built in index order through Reset and SetZoneRange,
 * and PrepareZones gives them their numbers. Each zone's Distribute then rewrites mDistance and
 * mGoing of the left curve's steps around its target step, marking them with mIsDiv and its zone
 * number. ProjectSteps or ProjectRightCurve then intersects center-to-left lines with other curves
 * to place matching steps, and UpdateMinGoing and GetFirstGoingChange measure the narrowest going
 * per zone.
 */
using A;
using Brivelin.PrilaZo;

namespace A
{
    /// <summary>
    /// One zone around a target step. It reads its curves through the owning distributor, so every
    /// zone edits the same shared step collections, and a zone's Distribute sees the mIsDiv marks
    /// left by zones that ran before it.
    /// </summary>
    internal class WinderZone
    {
        /// <summary>
        /// Stays -1 until PrepareZones numbers the zone. Distribute writes it into mNumOfDisEle of
        /// every step it reshapes, and UpdateMinGoing finds the zone's steps by that tag.
        /// </summary>
        public int Index = -1;
        /// <summary>
        /// Index of the step the zone narrows towards, set from the range midpoint by SetRange and
        /// possibly moved down to FirstStep by SetBounds.
        /// </summary>
        public int TargetStep;
        /// <summary>
        /// Lowest step index Distribute may start reshaping from; its before-side start is clamped
        /// up to this value.
        /// </summary>
        public int FirstStep;

        /// <summary>
        /// Highest step index Distribute may reshape. SetRange sets it to CntSteps and SetBounds
        /// narrows it.
        /// </summary>
        public int LastStep;

        /// <summary>
        /// Center-curve distance given to SetRange; End below is its partner.
        /// </summary>
        public double Start;

        public double End;

        /// <summary>
        /// Values given to SetBounds, kept alongside the step range they produce.
        /// </summary>
        public double LowerBound;

        public double UpperBound;

        /// <summary>
        /// Number of steps on each side of the target that Distribute reshapes. PrepareZones raises
        /// it to at least the minimum it is given.
        /// </summary>
        public int Spread;

        /// <summary>
        /// Added to Spread in Distribute. IncreaseSpread and IncreaseAllSpreads grow it, and
        /// SetBounds resets or recalculates it.
        /// </summary>
        public int ExtraSpread;

        /// <summary>
        /// Below 1E-08 Distribute weights its going reduction by the split ratio; above it, the
        /// offset is subtracted from the inner span before spreading the excess.
        /// </summary>
        public double Offset;

        /// <summary>
        /// Narrowest going found by the last UpdateMinGoing for this zone, and the difference from
        /// the value before that call.
        /// </summary>
        public double MinGoing;

        public double GoingChange;

        private WinderDistributor distributor;

        public WinderZone(WinderDistributor distributor)
        {
            this.distributor = distributor;
        }

        /// <summary>
        /// The three curve properties are read from the distributor on each access, so a zone
        /// always works on whatever curves the distributor currently holds.
        /// </summary>
        public Brivelin.CyAEC.Elements.Stair.StairMath.StairCurve CenterCurve
        {
            get
            {
                return this.distributor.CenterCurve;
            }
        }

        public Brivelin.CyAEC.Elements.Stair.StairMath.StairCurve LeftCurve
        {
            get
            {
                return this.distributor.LeftCurve;
            }
        }

        public Brivelin.CyAEC.Elements.Stair.StairMath.StairCurve RightCurve
        {
            get
            {
                return this.distributor.RightCurve;
            }
        }

        /// <summary>
        /// Rebuilds the left-curve steps from the before-side start through the after-side end so
        /// goings shrink in equal decrements towards the target step from both sides. It matches
        /// this against the spans found by mapping center-curve distances onto the left curve. It
        /// returns false when a mapping misses or when every left step is already placed, and also
        /// on any exception. Steps are edited in place, so a false result can leave some already
        /// changed.
        /// </summary>
        public bool Distribute()
        {
            try
            {
                Brivelin.CyAEC.Elements.Stair.StairMath.StairCurve stairCurveCenter = this.CenterCurve;
                Brivelin.CyAEC.Elements.Stair.StairMath.StairCurve stairCurveInner = this.LeftCurve;
                Brivelin.CyAEC.Elements.Stair.StairMath.StepPointCollection stairStepsCenter = stairCurveCenter.Stairs;
                Brivelin.CyAEC.Elements.Stair.StairMath.StepPointCollection stairStepsInner = stairCurveInner.Stairs;
                int zoneIndex = this.Index;
                // ExtraSpread widens the zone beyond the Spread set by SetRange and PrepareZones.
                int spread = this.Spread + this.ExtraSpread;
                int targetStep = this.TargetStep;
                int firstStep = this.FirstStep;
                int lastStep = this.LastStep;
                double offset = this.Offset;
                Brivelin.CyMath.Vector2 point = new Brivelin.CyMath.Vector2();
                Brivelin.CyMath.Vector2 direction = new Brivelin.CyMath.Vector2();
                Brivelin.CyMath.Vector2 hit = new Brivelin.CyMath.Vector2();
                int closest = -1;
                int k = 0;
                int hitIndex = -1;
                int cntSteps = stairCurveCenter.CntSteps;
                // Used throughout as the uniform step length on the center curve, so center
                // distances are simply multiples of it.
                double going = stairCurveCenter.dGetEwigkeit(0);
                // Below this fraction of the target step lying after the split point, the target
                // is treated as ending at the split. That moves the first reshaped step up by one
                // and switches the weight formulas on both sides.
                double minRatio = 0.075;
                double ratioBefore = 0.5;
                double ratioAfter;
                double startCenter = 0.0;
                double startInner = 0.0;
                double targetCenter = 0.0;
                double targetInner = 0.0;
                double weightSum;
                double excess;
                double delta;
                double position;
                double currentGoing;
                int first;
                int freeStep;
                int sum;
                // At the zone's lower edge the whole target step counts as after the split, and at
                // its upper edge as before it; no curve element is searched in those cases.
                if (firstStep == targetStep)
                {
                    ratioBefore = 0.0;
                    ratioAfter = 1.0;
                    targetCenter = going * (targetStep + ratioBefore);
                }
                else if (lastStep == targetStep)
                {
                    ratioBefore = 1.0;
                    ratioAfter = 0.0;
                    targetCenter = going * (targetStep + ratioBefore);
                }
                else
                {
                    // Midpoint of the target step on the center curve. The loop picks the element
                    // index whose dGetBahnLaenge value lies nearest to it, and the 1E-08 allowance
                    // makes a tie go to the later element.
                    position = stairStepsCenter[targetStep].mDistance + stairStepsCenter[targetStep].mGoing / 2.0;
                    k = 0;
                    closest = -1;
                    double best = 1E+30;
                    while (k < stairCurveCenter.Elements.Count)
                    {
                        double distance = Brivelin.CyMath.Util.Abs(position - stairCurveCenter.dGetBahnLaenge(k));
                        if (distance < best + 1E-08)
                        {
                            best = distance;
                            closest = k;
                        }
                        k++;
                    }
                    if (closest < 0)
                    {
                        return false;
                    }
                    if (closest >= stairCurveCenter.Elements.Count)
                    {
                        return false;
                    }
                    double middle = stairStepsCenter[targetStep].mDistance + stairStepsCenter[targetStep].mGoing / 2.0;
                    double shift = stairCurveCenter.dGetBahnLaenge(closest) - middle;
                    // Fraction of the target step before the chosen element position. For example,
                    // with going 0.28 and a shift of 0.07, (0.14 + 0.07) / 0.28 = 0.75 before and
                    // 0.25 after.
                    ratioBefore = (going / 2.0 + shift) / going;
                    ratioAfter = 1.0 - ratioBefore;
                }
                // For example, target 6 and spread 3 give first = 3, or 4 when ratioAfter is under
                // minRatio. The result is never below FirstStep.
                first = targetStep - spread;
                if (ratioAfter < minRatio)
                {
                    first++;
                }
                if (first < firstStep)
                {
                    first = firstStep;
                }
                // Steps up to first that no earlier zone placed are chained end to end with their
                // existing goings. Step first itself stays unmarked so the loop below sets its
                // start to the mapped position.
                k = 1;
                while (k <= first)
                {
                    if (!stairStepsInner[k].mIsDiv)
                    {
                        stairStepsInner[k].mDistance = stairStepsInner[k - 1].mDistance + stairStepsInner[k - 1].mGoing;
                        if (k < first)
                        {
                            stairStepsInner[k].mIsDiv = true;
                        }
                    }
                    k++;
                }
                // Looks for any step not yet placed; when all are marked there is nothing left for
                // this zone to lay out.
                freeStep = -1;
                k = 0;
                while (k < cntSteps && freeStep < 0)
                {
                    if (!stairStepsInner[k].mIsDiv)
                    {
                        freeStep = k;
                    }
                    k++;
                }
                if (freeStep < 0)
                {
                    return false;
                }
                sum = 1;
                // The before side is only reshaped when at least one step lies between first and
                // the target.
                if (targetStep > first)
                {
                    double startPosition = 0.0;
                    double startGoing = 0.0;
                    int countBefore = targetStep - first;
                    // In both branches the center distance going*first is mapped to the left
                    // curve. jaMoved evaluates the center curve there, filling point, direction
                    // and hitIndex, and GetEleBeiPos intersects the left curve from that point and
                    // direction to give startInner.
                    if (!stairStepsInner[first].mIsDiv)
                    {
                        startCenter = going * first;
                        stairCurveCenter.jaMoved(startCenter, 0.0, 0.05, ref point, ref direction, ref hitIndex);
                        if (hitIndex < 0)
                        {
                            return false;
                        }
                        hitIndex = stairCurveInner.GetEleBeiPos(point, direction, ref startInner, ref hit, 1E-08);
                        if (hitIndex < 0)
                        {
                            return false;
                        }
                        startPosition = startInner;
                        startGoing = going;
                    }
                    else
                    {
                        startCenter = going * first;
                        stairCurveCenter.jaMoved(startCenter, 0.0, 0.05, ref point, ref direction, ref hitIndex);
                        if (hitIndex < 0)
                        {
                            return false;
                        }
                        hitIndex = stairCurveInner.GetEleBeiPos(point, direction, ref startInner, ref hit, 1E-08);
                        if (hitIndex < 0)
                        {
                            return false;
                        }
                        startPosition = startInner;
                        startGoing = going;
                    }
                    // Split point on the center curve. For example, with going 0.28, target 6 and
                    // ratioBefore 0.75 it is 0.28 * 6.75 = 1.89.
                    targetCenter = going * (targetStep + ratioBefore);
                    stairCurveCenter.jaMoved(targetCenter, 0.0, 0.05, ref point, ref direction, ref hitIndex);
                    if (hitIndex < 0)
                    {
                        return false;
                    }
                    hitIndex = stairCurveInner.GetEleBeiPos(point, direction, ref targetInner, ref hit, 1E-08);
                    if (hitIndex < 0)
                    {
                        return false;
                    }
                    if (offset < 1E-08)
                    {
                        // Excess is how much longer the center span is than the left span. Weights
                        // for countBefore 3 are sum = 1 + 6 = 7 and weightSum = (7 + 3) *
                        // ratioBefore, which is 5 for a ratio of 0.5.
                        excess = targetCenter - startCenter - (targetInner - startInner);
                        k = 1;
                        sum = 1;
                        while (k <= countBefore)
                        {
                            sum += k;
                            k++;
                        }
                        weightSum = (sum + countBefore) * ratioBefore;
                    }
                    else
                    {
                        double adjusted = offset;
                        // When the left span is longer than the center span, the offset is
                        // mirrored about one going. For example, going 0.28 and offset 0.10 give
                        // 0.28 + 0.18 = 0.46.
                        if (targetCenter - startCenter - (targetInner - startInner) < -1E-08)
                        {
                            adjusted = going + (going - offset);
                        }
                        if (ratioAfter < minRatio)
                        {
                            // With the target ending at the split, a whole going and a whole
                            // adjusted offset are taken out of the spans, and only countBefore - 1
                            // decrements are weighted.
                            excess = targetCenter - startCenter - going * 1.0 - (targetInner - startInner - adjusted * 1.0);
                            k = 1;
                            sum = 0;
                            while (k < countBefore)
                            {
                                sum += k;
                                k++;
                            }
                            weightSum = sum;
                        }
                        else
                        {
                            excess = targetCenter - startCenter - going * ratioBefore - (targetInner - startInner - adjusted * ratioBefore);
                            k = 1;
                            sum = 0;
                            while (k <= countBefore)
                            {
                                sum += k;
                                k++;
                            }
                            weightSum = sum;
                        }
                    }
                    // Step k before the target gets going - k*delta, so the total reduction is
                    // delta times the weight sum. In the offset branches that equals the excess
                    // exactly. A zero weight sum gives an infinite delta rather than an exception.
                    delta = excess / weightSum;
                    position = startPosition;
                    currentGoing = startGoing;
                    k = 1;
                    // Walks from first up to targetStep - 1. For example, going 0.28, delta 0.02
                    // and countBefore 3 give goings 0.26, 0.24 and 0.22. Unplaced steps also get
                    // their start from the running position, while placed steps keep their start
                    // and only get the new going.
                    while (k <= countBefore)
                    {
                        int index = first + k - 1;
                        if (!stairStepsInner[index].mIsDiv)
                        {
                            currentGoing -= delta;
                            stairStepsInner[index].mDistance = position;
                            stairStepsInner[index].mGoing = currentGoing;
                            position = stairStepsInner[index].mDistance + stairStepsInner[index].mGoing;
                            stairStepsInner[index].mIsDiv = true;
                        }
                        else
                        {
                            currentGoing -= delta;
                            stairStepsInner[index].mGoing = currentGoing;
                            position = stairStepsInner[index].mDistance + stairStepsInner[index].mGoing;
                        }
                        k++;
                    }
                    // The target step either fills exactly up to the mapped split point, or
                    // continues the sequence by one more delta (0.20 in the example above).
                    stairStepsInner[targetStep].mDistance = position;
                    if (ratioAfter < minRatio)
                    {
                        stairStepsInner[targetStep].mGoing = targetInner - position;
                    }
                    else
                    {
                        stairStepsInner[targetStep].mGoing = currentGoing - delta;
                    }
                    stairStepsInner[targetStep].mIsDiv = true;
                }
                int nextStep = targetStep + 1;
                // Equals targetStep + spread, clamped to LastStep. For example, target 6, spread 3
                // and LastStep 20 give steps 7 to 9 and countAfter 3.
                int lastChanged = nextStep + spread - 1;
                if (lastChanged > lastStep)
                {
                    lastChanged = lastStep;
                }
                if (nextStep <= lastChanged)
                {
                    int countAfter = lastChanged - targetStep;
                    double endInner = 0.0;
                    // Maps the split point again because targetInner is still 0 when the
                    // before-side block was skipped, and the after-side spans are measured from
                    // it.
                    stairCurveCenter.jaMoved(targetCenter, 0.0, 0.05, ref point, ref direction, ref hitIndex);
                    if (hitIndex < 0)
                    {
                        return false;
                    }
                    hitIndex = stairCurveInner.GetEleBeiPos(point, direction, ref targetInner, ref hit, 1E-08);
                    if (hitIndex < 0)
                    {
                        return false;
                    }
                    // Center distance at the end of the last reshaped step, mapped to endInner so
                    // the left span can be compared with the center span.
                    double endCenter = going * (lastChanged + 1.0);
                    stairCurveCenter.jaMoved(endCenter, 0.0, 0.05, ref point, ref direction, ref hitIndex);
                    if (hitIndex < 0)
                    {
                        return false;
                    }
                    hitIndex = stairCurveInner.GetEleBeiPos(point, direction, ref endInner, ref hit, 1E-08);
                    if (hitIndex < 0)
                    {
                        return false;
                    }
                    if (offset < 1E-08)
                    {
                        sum = 1;
                        // Same weighting as the before side, except that sum starts at 0 instead
                        // of 1 when the target ends at the split.
                        if (ratioAfter < minRatio)
                        {
                            sum = 0;
                        }
                        excess = endCenter - targetCenter - (endInner - targetInner);
                        k = 1;
                        while (k <= countAfter)
                        {
                            sum += k;
                            k++;
                        }
                        weightSum = (sum + countAfter) * ratioAfter;
                    }
                    else
                    {
                        double adjusted = offset;
                        // The sign test reuses the before-side spans, so both sides choose the
                        // same adjusted value when both ran.
                        if (targetCenter - startCenter - (targetInner - startInner) < -1E-08)
                        {
                            adjusted = going + (going - offset);
                        }
                        if (ratioAfter < minRatio)
                        {
                            excess = endCenter - targetCenter - going * 1.0 - (endInner - targetInner - adjusted * 1.0);
                            k = 1;
                            sum = 0;
                            while (k < countAfter)
                            {
                                sum += k;
                                k++;
                            }
                            weightSum = sum;
                        }
                        else
                        {
                            excess = endCenter - targetCenter - going * ratioAfter - (endInner - targetInner - adjusted * ratioAfter);
                            k = 1;
                            sum = 0;
                            while (k <= countAfter)
                            {
                                sum += k;
                                k++;
                            }
                            weightSum = sum;
                        }
                    }
                    delta = excess / weightSum;
                    // The mapped end position is recomputed here and becomes the fixed end from
                    // which steps are laid backwards.
                    position = going * (lastChanged + 1.0);
                    stairCurveCenter.jaMoved(position, 0.0, 0.05, ref point, ref direction, ref hitIndex);
                    if (hitIndex < 0)
                    {
                        return false;
                    }
                    hitIndex = stairCurveInner.GetEleBeiPos(point, direction, ref position, ref hit, 1E-08);
                    if (hitIndex < 0)
                    {
                        return false;
                    }
                    currentGoing = going;
                    k = 1;
                    // Walks down from lastChanged to targetStep + 1, subtracting goings going -
                    // delta, going - 2*delta and so on. The step next to the target therefore gets
                    // the narrowest going, and the end of lastChanged stays at the mapped end.
                    while (k <= countAfter)
                    {
                        int index = lastChanged - k + 1;
                        currentGoing -= delta;
                        position -= currentGoing;
                        stairStepsInner[index].mDistance = position;
                        stairStepsInner[index].mGoing = currentGoing;
                        stairStepsInner[index].mIsDiv = true;
                        k++;
                    }
                    // Closes the remaining gap. Either the step after the target starts at the
                    // split point and stretches to its neighbour, or the target step's going is
                    // stretched to reach the step after it.
                    if (ratioAfter < minRatio)
                    {
                        stairStepsInner[nextStep].mDistance = targetInner;
                        stairStepsInner[nextStep].mGoing = stairStepsInner[nextStep + 1].mDistance - stairStepsInner[nextStep].mDistance;
                    }
                    else
                    {
                        stairStepsInner[targetStep].mGoing = stairStepsInner[targetStep + 1].mDistance - stairStepsInner[targetStep].mDistance;
                    }
                }
                // Steps past the zone are shifted to follow its end at the uniform going; only
                // their starts change, not their stored goings.
                position = stairStepsInner[lastChanged].mDistance + stairStepsInner[lastChanged].mGoing;
                k = lastChanged + 1;
                while (k < cntSteps)
                {
                    stairStepsInner[k].mDistance = position;
                    position += going;
                    k++;
                }
                // Marks everything through lastChanged as placed, so a later zone keeps these
                // starts and only adjusts goings in its before-side loop.
                k = 0;
                while (k <= lastChanged)
                {
                    stairStepsInner[k].mIsDiv = true;
                    k++;
                }
                // Tags the reshaped steps with the zone number that UpdateMinGoing and
                // ProjectRightCurve rely on.
                k = first;
                while (k <= lastChanged)
                {
                    stairStepsInner[k].mNumOfDisEle = zoneIndex;
                    k++;
                }
                return true;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// Derives the target and spread from a center-curve interval. For example, start 1.0, end
        /// 2.0 and going 0.25 give middle 1.499975, target 5 and spread (int)2.005 = 2. A going
        /// below 1E-08 returns false before anything is changed.
        /// </summary>
        public bool SetRange(double start, double end)
        {
            try
            {
                double going = this.CenterCurve.dGetEwigkeit(0);
                if (going < 1E-08)
                {
                    return false;
                }
                // The small downward nudge makes a midpoint exactly on a step boundary fall into
                // the lower step.
                double middle = (start + end) / 2.0 - 0.0001 * going;
                int spread = (int)(0.5 * Brivelin.CyMath.Util.Abs(end - start) / going + 0.005);
                this.TargetStep = (int)(middle / going - 1E-08);
                this.FirstStep = 0;
                // Set to CntSteps, one past the last step index, until SetBounds narrows it.
                this.LastStep = this.CenterCurve.CntSteps;
                this.Spread = spread;
                this.Start = start;
                this.End = end;
                return true;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// Narrows the zone to the steps between two center-curve distances and adds extra spread
        /// when the target sits within two steps of either bound.
        /// </summary>
        public bool SetBounds(double lower, double upper)
        {
            try
            {
                double going = this.CenterCurve.dGetEwigkeit(0);
                if (going < 1E-08)
                {
                    return false;
                }
                this.LowerBound = lower;
                this.UpperBound = upper;
                // When the target is already the last step, only the bounds are stored; the step
                // range and ExtraSpread keep their earlier values.
                if (this.TargetStep == this.CenterCurve.CntSteps - 1)
                {
                    return true;
                }
                // The 1E-08 allowance keeps exact multiples from truncating down. For example,
                // 0.75 / 0.25 evaluating to 2.9999999 still yields 3.
                this.FirstStep = (int)(lower / going + 1E-08);
                this.LastStep = (int)(upper / going + 1E-08);
                this.ExtraSpread = 0;
                // Near the lower bound the target moves onto FirstStep, so ExtraSpread always
                // becomes 1. Near the upper bound it is the gap plus one, for example 2 for
                // LastStep 10 and target 9.
                if (this.TargetStep - this.FirstStep < 2)
                {
                    this.TargetStep = this.FirstStep;
                    this.ExtraSpread = this.TargetStep - this.FirstStep + 1;
                }
                else if (this.LastStep - this.TargetStep < 2)
                {
                    this.ExtraSpread = this.LastStep - this.TargetStep + 1;
                }
                return true;
            }
            catch
            {
                return false;
            }
        }
    }

    /// <summary>
    /// Typed list of zones. The indexer returns null for an index at or past Count, and the setter
    /// ignores it. A negative index reaches the underlying list, which throws
    /// ArgumentOutOfRangeException.
    /// </summary>
    internal class WinderZoneCollection : System.Collections.CollectionBase
    {
        public WinderZoneCollection()
        {
        }

        public int Add(WinderZone zone)
        {
            return base.List.Add(zone);
        }

        /// <summary>
        /// Adds the same zone objects, not copies. Passing this collection to itself changes the
        /// list while enumerating it, which makes the enumerator throw.
        /// </summary>
        public void AddRange(WinderZoneCollection zones)
        {
            foreach (WinderZone zone in zones)
            {
                base.List.Add(zone);
            }
        }

        public WinderZone this[int index]
        {
            get
            {
                if (index >= base.List.Count)
                {
                    return null;
                }
                return (WinderZone)base.List[index];
            }
            set
            {
                if (index < base.List.Count)
                {
                    base.List[index] = value;
                }
            }
        }
    }

    /// <summary>
    /// Owns the zone list and the three curves taken from one staircase. Zone-level calls index
    /// into the list and swallow failures into false, 0 or 1E+99 results.
    /// </summary>
    internal class WinderDistributor
    {
        /// <summary>
        /// Null until Reset is called, so zone calls made earlier fail.
        /// </summary>
        private WinderZoneCollection zones;

        public Brivelin.CyAEC.Elements.Stair.StairMath.StairCurve CenterCurve;

        public Brivelin.CyAEC.Elements.Stair.StairMath.StairCurve LeftCurve;

        public Brivelin.CyAEC.Elements.Stair.StairMath.StairCurve RightCurve;

        public Brivelin.CyAEC.Elements.Stair.StairMath.StaircaseBase Staircase;

        /// <summary>
        /// Caches the staircase's three walking-line curve references once; the zones read them
        /// through this object.
        /// </summary>
        public WinderDistributor(Brivelin.CyAEC.Elements.Stair.StairMath.StaircaseBase staircase)
        {
            this.Staircase = staircase;
            this.CenterCurve = staircase.CurveWalkingLine;
            this.LeftCurve = staircase.CurveWalkingLineLeft;
            this.RightCurve = staircase.CurveWalkingLineRight;
        }

        /// <summary>
        /// Rejects a count below 1 and otherwise replaces the zone list with an empty one, so zones
        /// must be added again through SetZoneRange.
        /// </summary>
        public bool Reset(int count)
        {
            if (count < 1)
            {
                return false;
            }
            this.zones = new WinderZoneCollection();
            return true;
        }

        /// <summary>
        /// Appends a new zone only when index equals the current count, so zones have to be defined
        /// in order 0, 1, 2 and so on. A larger index yields null from the indexer, and the
        /// resulting exception becomes false.
        /// </summary>
        public bool SetZoneRange(int index, double start, double end)
        {
            try
            {
                if (index == this.zones.Count)
                {
                    this.zones.Add(new WinderZone(this));
                }
                return this.zones[index].SetRange(start, end);
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Numbers zones in list order, which sets the Index that Distribute tags steps with. It
        /// also applies one offset to all zones and lifts each spread to at least minSpread.
        /// </summary>
        public bool PrepareZones(int minSpread, double offset)
        {
            int index = 0;
            foreach (WinderZone zone in this.zones)
            {
                if (zone.Spread < minSpread)
                {
                    zone.Spread = minSpread;
                }
                zone.Offset = offset;
                zone.Index = index;
                index++;
            }
            return true;
        }

        /// <summary>
        /// Calls dAskAnzahlung on each curve with its own step count, the staircase going and 0.0,
        /// and stops at the first false result.
        /// </summary>
        public bool ResetCurves()
        {
            try
            {
                double going = this.Staircase.mProps.Going;
                if (!this.CenterCurve.dAskAnzahlung(this.CenterCurve.CntSteps, going, 0.0))
                {
                    return false;
                }
                if (!this.LeftCurve.dAskAnzahlung(this.LeftCurve.CntSteps, going, 0.0))
                {
                    return false;
                }
                if (!this.RightCurve.dAskAnzahlung(this.RightCurve.CntSteps, going, 0.0))
                {
                    return false;
                }
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Intersects curve with the line through from and to. When a hit lies within tolerance of
        /// the hit element's start distance, or else of start plus dGetElemDistance(index), the
        /// point and distance snap to that position. The element index is returned whether or not a
        /// snap happened, and -1 on exception.
        /// </summary>
        public static int IntersectSnapped(Brivelin.CyAEC.Elements.Stair.StairMath.StairCurve curve, Brivelin.CyMath.Vector2 from, Brivelin.CyMath.Vector2 to, ref double distance, ref Brivelin.CyMath.Vector2 point, double tolerance)
        {
            try
            {
                int index = curve.GetEleBeiPos(from, to, ref distance, ref point, tolerance);
                if (index >= 0)
                {
                    double snapDistance = 0.0;
                    Brivelin.CyMath.Vector2 snapPoint = new Brivelin.CyMath.Vector2();
                    if (curve.GetStartxNumber(index, ref snapDistance))
                    {
                        if (curve.GetPointsXY(snapDistance, ref snapPoint) >= 0)
                        {
                            if (snapPoint.GetDistanceTo(point) < tolerance)
                            {
                                point.x = snapPoint.x;
                                point.y = snapPoint.y;
                                distance = snapDistance;
                            }
                            else
                            {
                                snapDistance += curve.dGetElemDistance(index);
                                if (curve.GetPointsXY(snapDistance, ref snapPoint) >= 0)
                                {
                                    if (snapPoint.GetDistanceTo(point) < tolerance)
                                    {
                                        point.x = snapPoint.x;
                                        point.y = snapPoint.y;
                                        distance = snapDistance;
                                    }
                                }
                            }
                        }
                    }
                }
                // A negative index means no hit; the distance and point are left as GetEleBeiPos
                // set them.
                return index;
            }
            catch
            {
                return -1;
            }
        }

        /// <summary>
        /// Places each step on the left and right curves where the line from the center step point
        /// to the left-curve step point crosses them. It then derives the goings from consecutive
        /// distances. With strict set, any miss fails the call; otherwise a miss reuses the
        /// previous step's position.
        /// </summary>
        public bool ProjectSteps(bool strict, Brivelin.CyAEC.Elements.Stair.StairMath.StairCurve left, Brivelin.CyAEC.Elements.Stair.StairMath.StairCurve right)
        {
            try
            {
                int i = 0;
                double leftDistance = 0.0;
                double rightDistance = 0.0;
                const double wideTolerance = 0.02;
                const double narrowTolerance = 0.01;
                int hitIndex = -1;
                Brivelin.CyMath.Vector2 centerPoint = new Brivelin.CyMath.Vector2();
                Brivelin.CyMath.Vector2 innerPoint = new Brivelin.CyMath.Vector2();
                Brivelin.CyMath.Vector2 leftPoint = new Brivelin.CyMath.Vector2();
                Brivelin.CyMath.Vector2 rightPoint = new Brivelin.CyMath.Vector2();
                Brivelin.CyAEC.Elements.Stair.BaseStairProperties mProps = this.Staircase.mProps;
                // The exception thrown here is caught by this method's own catch, so callers only
                // see false.
                if (!left.dAskAnzahlung(mProps.StairSteps - 1, mProps.Going, mProps.StepHeight))
                {
                    throw new BaseArgumentException(Brivelin.CyAEC.ResourceHelper.GetString(PP.L(10504)));
                }
                if (!right.dAskAnzahlung(mProps.StairSteps - 1, mProps.Going, mProps.StepHeight))
                {
                    throw new BaseArgumentException(Brivelin.CyAEC.ResourceHelper.GetString(PP.L(10504)));
                }
                Brivelin.CyAEC.Elements.Stair.StairMath.StepPoint centerStep = null;
                Brivelin.CyAEC.Elements.Stair.StairMath.StepPoint leftStep = null;
                Brivelin.CyAEC.Elements.Stair.StairMath.StepPoint innerStep = null;
                for (i = 0; i < this.CenterCurve.CntSteps; i++)
                {
                    centerStep = this.CenterCurve.GetStep(i);
                    innerStep = this.LeftCurve.GetStep(i);
                    if (this.CenterCurve.GetPointsXY(centerStep.mDistance, ref centerPoint) < 0)
                    {
                        return false;
                    }
                    if (this.LeftCurve.GetPointsXY(innerStep.mDistance, ref innerPoint) < 0)
                    {
                        return false;
                    }
                    // The narrow tolerance is tried first, and the wider one only when nothing is
                    // hit.
                    hitIndex = WinderDistributor.IntersectSnapped(left, centerPoint, innerPoint, ref leftDistance, ref leftPoint, narrowTolerance);
                    if (hitIndex < 0)
                    {
                        hitIndex = WinderDistributor.IntersectSnapped(left, centerPoint, innerPoint, ref leftDistance, ref leftPoint, wideTolerance);
                    }
                    if (hitIndex < 0)
                    {
                        if (strict)
                        {
                            return false;
                        }
                        // A miss at step 0 has no previous step to copy, so the whole step is
                        // skipped and both of its side entries keep their old values.
                        if (i <= 0)
                        {
                            continue;
                        }
                        Brivelin.CyAEC.Elements.Stair.StairMath.StepPoint previousLeft = left.GetStep(i - 1);
                        leftPoint.x = previousLeft.X;
                        leftPoint.y = previousLeft.Y;
                        leftDistance = previousLeft.mDistance;
                    }
                    hitIndex = WinderDistributor.IntersectSnapped(right, centerPoint, innerPoint, ref rightDistance, ref rightPoint, narrowTolerance);
                    if (hitIndex < 0)
                    {
                        hitIndex = WinderDistributor.IntersectSnapped(right, centerPoint, innerPoint, ref rightDistance, ref rightPoint, wideTolerance);
                    }
                    if (hitIndex < 0)
                    {
                        if (strict)
                        {
                            return false;
                        }
                        if (i <= 0)
                        {
                            continue;
                        }
                        Brivelin.CyAEC.Elements.Stair.StairMath.StepPoint previousRight = right.GetStep(i - 1);
                        rightPoint.x = previousRight.X;
                        rightPoint.y = previousRight.Y;
                        rightDistance = previousRight.mDistance;
                    }
                    leftStep = left.GetStep(i);
                    Brivelin.CyAEC.Elements.Stair.StairMath.StepPoint rightStep = right.GetStep(i);
                    // Keeps distances from running backwards: a step ending up before its
                    // predecessor is moved 0.005 past it. Only the left side is checked when it
                    // needs the move; otherwise the right side is checked.
                    if (i > 1)
                    {
                        Brivelin.CyAEC.Elements.Stair.StairMath.StepPoint previousLeftStep = left.GetStep(i - 1);
                        Brivelin.CyAEC.Elements.Stair.StairMath.StepPoint previousRightStep = right.GetStep(i - 1);
                        if (previousLeftStep.mDistance > leftDistance)
                        {
                            // centerPoint and innerPoint serve as scratch here; both are
                            // recomputed at the start of the next step.
                            double shiftedLeft = previousLeftStep.mDistance + 0.005;
                            if (left.GetPointsXY(shiftedLeft, ref centerPoint) >= 0)
                            {
                                leftDistance = shiftedLeft;
                                leftPoint.CopyValuesFrom(centerPoint);
                            }
                        }
                        else if (previousRightStep.mDistance > rightDistance)
                        {
                            double shiftedRight = previousRightStep.mDistance + 0.005;
                            if (right.GetPointsXY(shiftedRight, ref innerPoint) >= 0)
                            {
                                rightDistance = shiftedRight;
                                rightPoint.CopyValuesFrom(innerPoint);
                            }
                        }
                    }
                    leftStep.X = leftPoint.x;
                    leftStep.Y = leftPoint.y;
                    rightStep.X = rightPoint.x;
                    rightStep.Y = rightPoint.y;
                    leftStep.mDistance = leftDistance;
                    rightStep.mDistance = rightDistance;
                }
                // Each going is the gap to the next step's start. After this loop i equals
                // lastIndex, so the last step runs to the curve's Lenght.
                int lastIndex = this.CenterCurve.CntSteps - 1;
                for (i = 0; i < lastIndex; i++)
                {
                    left.Stairs[i].mGoing = left.Stairs[i + 1].mDistance - left.Stairs[i].mDistance;
                    right.Stairs[i].mGoing = right.Stairs[i + 1].mDistance - right.Stairs[i].mDistance;
                }
                left.Stairs[i].mGoing = left.Lenght - left.Stairs[i].mDistance;
                right.Stairs[i].mGoing = right.Lenght - right.Stairs[i].mDistance;
                return true;
            }
            catch
            {
            }
            return false;
        }

        /// <summary>
        /// Places right-curve steps where the line from each center step point to the left step
        /// point crosses the right curve, copies the zone tags, and rebuilds the right goings from
        /// the new distances. X and Y of the right steps are not set here.
        /// </summary>
        public bool ProjectRightCurve()
        {
            try
            {
                double distance = 0.0;
                int i = 0;
                Brivelin.CyMath.Vector2 centerPoint = new Brivelin.CyMath.Vector2();
                Brivelin.CyMath.Vector2 innerPoint = new Brivelin.CyMath.Vector2();
                Brivelin.CyMath.Vector2 rightPoint = new Brivelin.CyMath.Vector2();
                Brivelin.CyAEC.Elements.Stair.StairMath.StepPoint centerStep = null;
                Brivelin.CyAEC.Elements.Stair.StairMath.StepPoint innerStep = null;
                Brivelin.CyAEC.Elements.Stair.StairMath.StepPoint rightStep = null;
                for (i = 0; i < this.CenterCurve.CntSteps; i++)
                {
                    centerStep = this.CenterCurve.GetStep(i);
                    innerStep = this.LeftCurve.GetStep(i);
                    rightStep = this.RightCurve.GetStep(i);
                    if (this.CenterCurve.GetPointsXY(centerStep.mDistance, ref centerPoint) < 0)
                    {
                        return false;
                    }
                    if (this.LeftCurve.GetPointsXY(innerStep.mDistance, ref innerPoint) < 0)
                    {
                        return false;
                    }
                    // Uses a 1E-08 tolerance with no snapping or fallback, so a single miss fails
                    // the whole projection after earlier steps have been changed.
                    if (this.RightCurve.GetEleBeiPos(centerPoint, innerPoint, ref distance, ref rightPoint, 1E-08) < 0)
                    {
                        return false;
                    }
                    rightStep.mDistance = distance;
                    // Copying the left tag lets UpdateMinGoing compare left and right goings of
                    // the same zone.
                    rightStep.mNumOfDisEle = innerStep.mNumOfDisEle;
                }
                int lastIndex = this.CenterCurve.CntSteps - 1;
                Brivelin.CyAEC.Elements.Stair.StairMath.StepPoint currentStep = null;
                Brivelin.CyAEC.Elements.Stair.StairMath.StepPoint nextStep = null;
                // With a single step, its going is left unchanged.
                if (lastIndex > 0)
                {
                    for (i = 0; i < lastIndex; i++)
                    {
                        currentStep = this.RightCurve.GetStep(i);
                        nextStep = this.RightCurve.GetStep(i + 1);
                        currentStep.mGoing = nextStep.mDistance - currentStep.mDistance;
                    }
                    nextStep.mGoing = this.RightCurve.Lenght - nextStep.mDistance;
                }
                return true;
            }
            catch
            {
            }
            return false;
        }

        /// <summary>
        /// Smallest stored MinGoing over all zones, or 1E+99 when the list is empty.
        /// </summary>
        public double GetMinGoing()
        {
            double minGoing = 1E+99;
            foreach (WinderZone zone in this.zones)
            {
                minGoing = Brivelin.CyMath.Util.Min(minGoing, zone.MinGoing);
            }
            return minGoing;
        }

        /// <summary>
        /// Takes the minimum left and right going over steps tagged with zoneIndex and stores it
        /// with the change from the previous value. For example, an old 0.12 and a new 0.15 give
        /// GoingChange 0.03. With no tagged steps, 1E+99 is stored.
        /// </summary>
        public double UpdateMinGoing(int zoneIndex)
        {
            try
            {
                double minGoing = 1E+99;
                Brivelin.CyAEC.Elements.Stair.StairMath.StepPoint leftStep = null;
                Brivelin.CyAEC.Elements.Stair.StairMath.StepPoint rightStep = null;
                for (int i = 0; i < this.CenterCurve.CntSteps; i++)
                {
                    leftStep = this.LeftCurve.GetStep(i);
                    rightStep = this.RightCurve.GetStep(i);
                    if (leftStep.mNumOfDisEle == zoneIndex)
                    {
                        minGoing = Brivelin.CyMath.Util.Min(minGoing, leftStep.mGoing);
                        minGoing = Brivelin.CyMath.Util.Min(minGoing, rightStep.mGoing);
                    }
                }
                // The indexer gives null for an index past the end, so the scan result is returned
                // without being stored. A negative index throws, and 1E+99 is returned.
                WinderZone zone = this.zones[zoneIndex];
                if (zone != null)
                {
                    zone.GoingChange = minGoing - zone.MinGoing;
                    zone.MinGoing = minGoing;
                }
                return minGoing;
            }
            catch
            {
            }
            return 1E+99;
        }

        /// <summary>
        /// Widens every zone by one step on the next Distribute; a later SetBounds can reset this.
        /// </summary>
        public void IncreaseAllSpreads()
        {
            try
            {
                foreach (WinderZone zone in this.zones)
                {
                    zone.ExtraSpread++;
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// An index out of range is swallowed and changes nothing.
        /// </summary>
        public void IncreaseSpread(int zoneIndex)
        {
            try
            {
                this.zones[zoneIndex].ExtraSpread++;
            }
            catch
            {
            }
        }

        /// <summary>
        /// Returns false when no zone exists at the index.
        /// </summary>
        public bool SetOffset(int zoneIndex, double offset)
        {
            try
            {
                this.zones[zoneIndex].Offset = offset;
                return true;
            }
            catch
            {
            }
            return false;
        }

        /// <summary>
        /// Returns the first zone's change, in list order, that exceeds 0.1; decreases and small
        /// increases are passed over, and 0.0 means none qualified.
        /// </summary>
        public double GetFirstGoingChange()
        {
            int i = 0;
            while (i < this.zones.Count)
            {
                double change = this.GetGoingChange(i);
                if (change > 0.1)
                {
                    return change;
                }
                i++;
            }
            return 0.0;
        }

        /// <summary>
        /// Returns 0.0 instead of failing when no zone exists at the index.
        /// </summary>
        public double GetGoingChange(int zoneIndex)
        {
            try
            {
                return this.zones[zoneIndex].GoingChange;
            }
            catch
            {
            }
            return 0.0;
        }

        /// <summary>
        /// Exposes the live list, so changes made through it affect this distributor's zones.
        /// </summary>
        public WinderZoneCollection Zones
        {
            get
            {
                return this.zones;
            }
        }
    }
}
