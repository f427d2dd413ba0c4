/*
 * Builds offset outline geometry from the truncation pieces of a StainedGlass model and packs it
 * into prime containers. The single-outline path sets a truncation's width and its extend and
 * remove modes, then collects the offset primes onto one layer and colors the container. The two
 * glass paths first merge caming pieces, and box or outer caming pieces, into one working
 * truncation. They divide its origin into segments, set widths, optionally prune pairs and keep
 * one or both primes of each pair. They then drop degenerate or out-of-limits lines and arcs,
 * shrink the rounding distance toward the shortest kept chord and close gaps. The result is
 * returned either as the raw container list or as parsed layers.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Collections.Generic;
using DorroTo.RenderControl.Primes;
using DorroTo.RenderControl.DrawDXF;
using System.Text.RegularExpressions;

namespace WeltaRia
{
	/// <summary>
	/// this class use to take Truncation class and Generate a new ALMount.
	/// </summary>
	public class SGGenerator
	{
		public SGGenerator()
		{
		}

      /// <summary>
      /// ********DEPRECIATED*********
      /// </summary>
      [Obsolete("This method is no longer used.  It's functionality may be out of date.", true)]
      public bool CorrectRadiusPiecesSort(ref Truncation SourceTruncation)
        {
            // Each piece is compared with the one before it in list order, and the first piece
            // with the last, so the list is treated as a closed loop.
            for (int Fail = 0; Fail < SourceTruncation.PieceList.Count; Fail++)
            {
                TruncationPiece Next = SourceTruncation.PieceList[Fail] as TruncationPiece;
                TruncationPiece before = null;
                if (Fail == 0)
                {
                    before = SourceTruncation.PieceList[SourceTruncation.PieceList.Count - 1] as TruncationPiece;
                }
                else
                {
                    before = SourceTruncation.PieceList[Fail - 1] as TruncationPiece;
                }
                // The arc test goes through the piece's type name text containing "Arc". An arc
                // whose end point lies within 0.001 in both X and Y of the previous piece's end
                // point is replaced in place by its reversed piece.
                if ((Next.ToString().Contains("Arc")) &&
                    (System.Math.Abs(Next.X2 - before.X2) < .001) &&
                    (System.Math.Abs(Next.Y2 - before.Y2) < .001))
                {
                    SourceTruncation.PieceList[Fail] = Next.GenerateReversePiece();
                }
            }
            return false;
        }

		/// <summary>
		/// Generate Single Locomotion
		/// </summary>
      public PrimeContainer GenerateSingle(Truncation Generator, string name, float Dimension, System.Drawing.Color color)
		{
         // A null truncation yields null rather than an empty container.
         if (Generator == null)
                return null;

         // These settings are written onto the truncation object that was passed in, and they have
         // to be in place before SetWidth runs on it.
         Generator.Extend = ExtendFrom.Both;
         Generator.Remove = RemovePair.Both;
         Generator.Width = Dimension;

         Generator.Tag = "GenerateGlass";
         Generator.SetWidth();

         PrimeContainer containerGenerated = new PrimeContainer();
         LayerContainer layerGenerated = new LayerContainer();

         containerGenerated.sName = name;
         // Limits start as a copy of the truncation container's limits and are passed through
         // PrimeHelper.RecalculateLimits at the end.
         containerGenerated.Limits = Generator.PC.Limits;
         containerGenerated.ID = Guid.NewGuid();

         layerGenerated.sLayerName = name;

         //get piece offseted to the dimension
         foreach(ADrawItems oPrime in SGFunctions.GenerateFinalOffsetedPrimes(Generator,(double)Dimension,0.01,0.00001,null,null))
         {
             layerGenerated.AddPrime(oPrime);
         }

         containerGenerated.AddLayer(layerGenerated);

         SGFunctions.SetColor(ref containerGenerated, color);

         // RecalculateLimits takes an ArrayList by ref, so the single container is wrapped in a
         // one-element list just for that call.
         System.Collections.ArrayList arrContainers = new System.Collections.ArrayList();
         arrContainers.Add(containerGenerated);
         PrimeHelper.RecalculateLimits(ref arrContainers);

         return containerGenerated;
      }

      /// <summary>
      /// Generate Single Locomotion
      /// </summary>
      public PrimeContainer GenerateSingle(StainedGlass oSG, GenerateFrom part, string Name, float Dimension, System.Drawing.Color color)
      {
         // trunc stays null when the chosen part is missing or part matches neither case, and the
         // call below then returns null.
         Truncation trunc = null;
         switch(part)
         {
            case GenerateFrom.Backer:
               // The truncation comes from the object returned by GetClone, not from oSG.Backer
               // itself.
               if (oSG.Backer != null)
                  trunc = ((Backer)oSG.Backer.GetClone()).Truncation;
               break;
            case GenerateFrom.Box:
               if (oSG.Box != null)
                  trunc = ((Box)oSG.Box.GetClone()).Truncation;
               break;
         }
         return GenerateSingle(trunc, Name, Dimension, color);
      }

      /// <summary>
      ///  before release segments
      /// </summary>
      public ArrayList GenerateGlass(string GeneratedName, StainedGlass oSG, float CamingWidth, float CamingHeartlineWidth, float BoxWidth, float BoxHeartlineOffset, Color GlassColor, bool WithOriginLines, bool RemoveHangingPairs, float RemoveHangingTolerance, bool RemovePairsCrossingOrigin, float MinimumPairLength)
      {
         Caming originalcaming = null;
         Box box = null;

         // Nothing is generated when there is neither a caming nor a box, or when the caming has
         // NeedNoChannel set. An empty list is returned, not null.
         if ((oSG.Caming == null && oSG.Box == null) || (oSG.Caming != null && oSG.Caming.NeedNoChannel))
            {
            return new ArrayList();
                }
         if(oSG.Caming != null)
         {
            // The caming clone becomes the accumulator: the layers and truncation pieces of every
            // entry in CamingList are appended to it, so later steps treat all camings as one.
            originalcaming = (Caming)oSG.Caming.GetClone();
         foreach(ACaming oLoopCaming in (ArrayList)oSG.CamingList)
         {
            foreach(LayerContainer oLayer in oLoopCaming.PC.oLayers)
              {
                originalcaming.PC.AddLayer(oLayer);
            }
            originalcaming.Truncation.PieceList.AddRange(oLoopCaming.Truncation.PieceList.ToArray());
         }
         }
            PrimeContainer Caming3Div2noChannel = null;
            // The box outline is offset by BoxHeartlineOffset minus half the heartline width. For
            // example, an offset of 0.5 with a heartline of 0.2 gives 0.4.
            PrimeContainer BoxnoChannel = GenerateSingle(oSG, GenerateFrom.Box,"",BoxHeartlineOffset - CamingHeartlineWidth/2,Color.Orange);

            // The box is rebuilt from the offset outline with both modes set and half the
            // heartline width, and BoxnoChannel is replaced by the box's own container.
            box = new Box(BoxnoChannel,oSG.RD);
            if(box != null)
            {
                box.Truncation.Remove = RemovePair.Both;
                box.Truncation.Extend = ExtendFrom.Both;
                box.Width = CamingHeartlineWidth/2;
                BoxnoChannel = box.PC;
            }

            if(originalcaming != null)
            {
                // Caming pieces keep both sides of each pair (RemovePair.None) at the full
                // heartline width, whereas the box uses Both at half width.
                originalcaming.Width = CamingHeartlineWidth;
                originalcaming.Truncation.Remove = RemovePair.None;
                originalcaming.Truncation.Extend = ExtendFrom.BigPiece;
                Caming3Div2noChannel = originalcaming.PC;
            }
            
            // round is the smaller of half the heartline width and the box offset when both parts
            // exist, otherwise whichever applies, and is then cut to 95%. For example, a heartline
            // of 0.2 and an offset of 0.5 give min(0.1, 0.5) = 0.1, which becomes 0.095.
            float round = 0;
            if((originalcaming != null) && (box != null))
                round = (CamingHeartlineWidth/2 < BoxHeartlineOffset)?CamingHeartlineWidth/2:BoxHeartlineOffset;
            else if (box != null)
                round = BoxHeartlineOffset;
            else if (originalcaming != null)
                round = CamingHeartlineWidth/2;

            
            round *=.95f;
            
            // areaest gathers the layers and pieces of both the box and the caming into one
            // truncation. Its limits come from the caming container when present, otherwise from
            // the box container.
            Truncation areaest = new Truncation(oSG.RD);
            areaest.Tag = "GenerateGlass";
            areaest.PC = new PrimeContainer();
            if(Caming3Div2noChannel != null)
                areaest.PC.Limits = Caming3Div2noChannel.Limits;
            else if(BoxnoChannel != null)
                areaest.PC.Limits = BoxnoChannel.Limits;
            
            if(BoxnoChannel != null)
            {
                    foreach(LayerContainer lc in BoxnoChannel.oLayers)
                    areaest.PC.AddLayer(lc);
                if(box != null)
                    areaest.PieceList.AddRange(box.Truncation.PieceList.ToArray());
            }

            if(Caming3Div2noChannel != null)
            {
                foreach(LayerContainer lc in Caming3Div2noChannel.oLayers)
                    areaest.PC.AddLayer(lc);
                areaest.PieceList.AddRange(originalcaming.Truncation.PieceList.ToArray());
            }
            
            // Segments are divided with round before SetWidth. The layer that SetWidth returns is
            // kept as "Generated Glass Segments" for the origin-line output.
            areaest.DivideOriginToSegments(round);

            LayerContainer generatedLayer = areaest.SetWidth();
            generatedLayer.sLayerName = "Generated Glass Segments";

            // Pruning runs after SetWidth, so it works on the pairs just produced.
            if (RemovePairsCrossingOrigin)
                areaest.RemovePairsThatCrossedOrigin(MinimumPairLength);

         if (RemoveHangingPairs)
                areaest.RemoveHangingPairs(RemoveHangingTolerance);

            PrimeContainer container = new PrimeContainer();
         container.sName = GeneratedName;
            LayerContainer layer = new LayerContainer();
            layer.sLayerName = GeneratedName;
            layer.color = GlassColor;
            LayerContainer lcontainercenterline = new LayerContainer();
            lcontainercenterline.sLayerName = "Generated Glass Origins";

         // Pieces without pairs are skipped. Each other piece adds its origin to the origins
         // layer. Pieces with RemovePair.None add both pair primes; the rest add only the one
         // PickPair reports as heavier, guarded against a negative or out-of-range index and null
         // entries.
         foreach (TruncationPiece oPiece in areaest.PieceList)
         {
             if (oPiece.Pair.Count > 0)
             {
                 object center;
                    oPiece.GetOrigin(out center);
                    lcontainercenterline.AddPrime(center);

                    if (oPiece.Remove == RemovePair.None)
                    {
                        if (oPiece.Pair.Count >= 1 && oPiece.Pair[0] != null)
                            layer.AddPrime(oPiece.Pair[0]);
                        if (oPiece.Pair.Count >= 2 && oPiece.Pair[1] != null)
                            layer.AddPrime(oPiece.Pair[1]);
                    }
                    else
                    {
                        int weight = oPiece.PickPair(TruncationPiece.PickType.Heavier);
                        if (weight >= 0 && oPiece.Pair.Count > weight && oPiece.Pair[weight] != null)
                            layer.AddPrime(oPiece.Pair[weight]);
                    }             
             }
            }

         container.AddLayer(layer);
            // The origins, segments and piece-ID layers are added only when WithOriginLines is
            // set.
            if (WithOriginLines)
            {
                container.AddLayer(lcontainercenterline);
                container.AddLayer(generatedLayer);
                container.AddLayer(areaest.SetID("Pieces ID"));
            }

            ArrayList items2Add = new ArrayList();
            items2Add.Add(container);

            double lowest = 0;
            double length = 0;
            bool Reverse = false;
            float x = 0,y = 0,x1 = 0,y1 = 0;
            // A line or arc is dropped when its length is 0, when either end lies outside
            // BoxnoChannel's limits, or when its chord rounds to 0 at three decimals. Otherwise, a
            // chord no longer than round sets round to 80% of that chord. For example, round 0.095
            // and chord 0.05 give 0.04.
            for(int u = 0; u < layer.oPrimes.Count; u++)
            {
               Reverse = false;
               if((layer.oPrimes[u] as DrawLine) != null)
               {
                  DrawLine temp = (DrawLine)layer.oPrimes[u];
                  x = temp.X1;
                  y = temp.Y1;
                  x1 = temp.X2;
                  y1 = temp.Y2;
                  length = temp.Length;
                  Reverse = true;
               }
               if((layer.oPrimes[u] as DrawArc) != null)
               {
                  DrawArc temp = (DrawArc)layer.oPrimes[u];
                  x = temp.X1;
                  y = temp.Y1;
                  x1 = temp.X2;
                  y1 = temp.Y2;
                  length = temp.Length;
                  Reverse = true;
               }
               if(Reverse)
               {
                  lowest = System.Math.Sqrt(System.Math.Pow((double)(x1 - x), 2) + System.Math.Pow((double)(y1 - y), 2));
                  if(length == 0 || !BoxnoChannel.LimitsContains(x, y, true) || !BoxnoChannel.LimitsContains(x1, y1, true) || (System.Math.Round(lowest, 3) == 0)) 
                  {
                     // u-- keeps the index on the element that moved into the removed slot, so it
                     // is not skipped.
                     layer.oPrimes.RemoveAt(u--);
                  }
                  else if(lowest <= round) // smallest distance interlock
                  {
                     round = (float)(lowest * .8);
                  }
               }
            }
            // round is floored at 0.01 before it is passed to CloseGapOnPrimes2 and ParseToLayers.
            if(round < .01)
               round = .01f;

            PrimeHelper.CloseGapOnPrimes2(ref layer.oPrimes,container.Limits,round);

            SGFunctions.SetColor(ref container,GlassColor);
            // With origin lines, the raw container list is returned; otherwise it goes through
            // ParseToLayers with the final round.
            if (WithOriginLines)
                return items2Add;
            return new RenderDXF().ParseToLayers(items2Add,round,true,false,true,"Generated Glass");
         }

        /// <summary>
        /// Gererate the SG with the inside square
        /// </summary>
        public System.Collections.ArrayList GenerateGlassCabinet(string GeneratedName, StainedGlass oSG, float CamingWidth, float CamingHeartlineWidth, Color GlassColor, bool WithOriginLines, bool RemoveHangingPairs, float RemoveHangingTolerance, bool RemovePairsCrossingOrigin, float MinimumPairLength)
        {

            // A caming is required; without one an empty list is returned. round starts at 95% of
            // half the heartline width, so 0.2 gives 0.095.
            if (oSG.Caming == null)
            {
                return new ArrayList();
            }

            float round = CamingHeartlineWidth / 2;
            round *= .95f;
            Caming originalcaming = (Caming)oSG.Caming.GetClone();
            Regex rOuter = new Regex(@"outer", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
            Regex rCabinet = new Regex(@"cabinet", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);

            foreach (ACaming oLoopCaming in (ArrayList)oSG.CamingList)
            {
                foreach (LayerContainer oLayer in oLoopCaming.PC.oLayers)
                {
                    originalcaming.PC.AddLayer(oLayer);
                }
                originalcaming.Truncation.PieceList.AddRange(oLoopCaming.Truncation.PieceList.ToArray());
            }
            originalcaming.Width = CamingHeartlineWidth;
            originalcaming.Truncation.Remove = RemovePair.None;
            originalcaming.Truncation.Extend = ExtendFrom.BigPiece;

            // Outer caming pieces get half width and both modes, and they are appended after the
            // caming pieces along with the outer caming's layers.
            if (originalcaming.OuterCaming != null)
            {
                originalcaming.OuterCaming.Width = CamingHeartlineWidth / 2;
                originalcaming.OuterCaming.Truncation.Remove = RemovePair.Both;
                originalcaming.OuterCaming.Truncation.Extend = ExtendFrom.Both;
                originalcaming.Truncation.PieceList.AddRange(originalcaming.OuterCaming.Truncation.PieceList.ToArray());
                foreach (LayerContainer oLayer in originalcaming.OuterCaming.PC.oLayers)
                {
                    originalcaming.PC.AddLayer(oLayer);
                }
            }

            //Generate The Rough List for divide
            Truncation areaest = new Truncation(oSG.RD);
            areaest.Tag = "GenerateGlass";
            areaest.PC = new PrimeContainer();
            // Limits come from the outer caming when there is one, otherwise from the caming.
            areaest.PC.Limits = (originalcaming.OuterCaming != null) ? originalcaming.OuterCaming.PC.Limits : originalcaming.PC.Limits;

            foreach (LayerContainer lc in originalcaming.PC.oLayers)
                areaest.PC.AddLayer(lc);
            areaest.PieceList.AddRange(originalcaming.Truncation.PieceList.ToArray());

            areaest.DivideOriginToSegments(round);
            // The layer SetWidth returns is not kept here, so only the origins layer is added when
            // WithOriginLines is set.
            areaest.SetWidth();
            if (RemovePairsCrossingOrigin)
                areaest.RemovePairsThatCrossedOrigin(MinimumPairLength);
            if (RemoveHangingPairs)
                areaest.RemoveHangingPairs(RemoveHangingTolerance);

            ArrayList items = new ArrayList();

            PrimeContainer container = new PrimeContainer();
            container.sName = GeneratedName;
            LayerContainer layer = new LayerContainer();
            layer.sLayerName = GeneratedName;
            layer.color = GlassColor;
            LayerContainer lcontainercenterline = new LayerContainer();
            lcontainercenterline.sLayerName = "Generated Glass Origins";

            // Pair selection is the same as in GenerateGlass: both primes for RemovePair.None,
            // otherwise only the heavier one.
            foreach (TruncationPiece oPiece in areaest.PieceList)
            {
                if (oPiece.Pair.Count > 0)
                {
                    object center;
                    oPiece.GetOrigin(out center);
                    lcontainercenterline.AddPrime(center);

                    if (oPiece.Remove == RemovePair.None)
                    {
                        if (oPiece.Pair.Count >= 1 && oPiece.Pair[0] != null)
                            layer.AddPrime(oPiece.Pair[0]);
                        if (oPiece.Pair.Count >= 2 && oPiece.Pair[1] != null)
                            layer.AddPrime(oPiece.Pair[1]);
                    }
                    else
                    {
                        int weight = oPiece.PickPair(TruncationPiece.PickType.Heavier);
                        if (weight >= 0 && oPiece.Pair.Count > weight && oPiece.Pair[weight] != null)
                            layer.AddPrime(oPiece.Pair[weight]);
                    }
                }
            }

            container.AddLayer(layer);
            if (WithOriginLines)
            {
                container.AddLayer(lcontainercenterline);
            }

            items.Add(container);

            float x = 0, y = 0, x1 = 0, y1 = 0;
            double length = 0;
            double lowest = 0;
            bool Reverse = false;
            // This is the same filter and round-shrinking as in GenerateGlass, but it tests
            // against the limits set on areaest.
            for (int u = 0; u < layer.oPrimes.Count; u++)
            {
                Reverse = false;
                if ((layer.oPrimes[u] as DrawLine) != null)
                {
                    DrawLine temp = (DrawLine)layer.oPrimes[u];
                    x = temp.X1;
                    y = temp.Y1;
                    x1 = temp.X2;
                    y1 = temp.Y2;
                    length = temp.Length;
                    Reverse = true;
                }
                if ((layer.oPrimes[u] as DrawArc) != null)
                {
                    DrawArc temp = (DrawArc)layer.oPrimes[u];
                    x = temp.X1;
                    y = temp.Y1;
                    x1 = temp.X2;
                    y1 = temp.Y2;
                    length = temp.Length;
                    Reverse = true;
                }
                if (Reverse)
                {
                    lowest = System.Math.Sqrt(System.Math.Pow((double)(x1 - x), 2) + System.Math.Pow((double)(y1 - y), 2));
                    if ((length == 0) || !PrimeHelper.LimitsContains(x, y, true, areaest.PC.Limits) || !PrimeHelper.LimitsContains(x1, y1, true, areaest.PC.Limits) || System.Math.Round(lowest,3)==0)
                    {
                        // u-- keeps the index on the element that moved into the removed slot.
                        layer.oPrimes.RemoveAt(u--);
                    }
                    else if (lowest <= round) // smallest distance interlock
                    {
                        round = (float)(lowest * .8);
                    }
                }
            }
            // round is floored at 0.01 before gap closing and parsing use it.
            if (round < .01) round = (float)0.01;
            PrimeHelper.CloseGapOnPrimes2(ref layer.oPrimes, container.Limits, round);

            SGFunctions.SetColor(ref container, GlassColor);
            if (WithOriginLines)
                return items;
            return new RenderDXF().ParseToLayers(items, round, true, false, true, "Generated Glass");
        }

        /// <summary>
        /// Selects which part of a StainedGlass the second GenerateSingle overload takes its
        /// truncation from.
        /// </summary>
        public enum GenerateFrom : int
        {
            Backer = 0,
            Box = 1,
        }
   }
}
