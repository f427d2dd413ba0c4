/*
 * Turns one line of input data into an import script by running it through a per-brand mapping of
 * conditions. GenerateImportScriptFromInput loads the mapping and sends each top-level unit
 * through ProcessWindowset. There a unit's conditions can set a window set ID, a NumberWide value
 * and question groups, while its child units and the line's own name-value pairs get question
 * groups only, through ProcessQuestions. Each condition goes through ProcessCondition, which tries
 * its matches in order: ProcessMatch checks a match's inputs against the pairs with StringMatches,
 * and ProcessFoundMatch turns a met match into output and follows its fallback chain. The only
 * state shared between calls is the per-thread set of matches whose fallback is being followed.
 */
using ZALDETIA.CommonLibrary;
using WeltaRia.Data;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;

namespace WeltaRia.BusinessLogic
{
    public class BusinessLogicLineImport
    {
        // Matches whose fallback is currently being followed on this thread.
        [ThreadStatic]
        private static HashSet<FENMEROImportMatch> fallbackChain;
        /// <summary>
        /// Returns null only when the current brand has no mapping, so callers must handle that.
        /// Otherwise windowsets are all-or-nothing: a unit whose conditions set no window set ID is
        /// not added, and if any unit is left out the whole list is cleared, while the line-level
        /// question groups are still returned. For example, with three top-level units of which two
        /// get an ID, the script comes back with no windowsets but with its question groups.
        /// </summary>
        public FENMEROImport GenerateImportScriptFromInput(FENMEROLineData nameValues, IAppDataAccess dataAccess, FENMEROUnitImportLog logger)
        {
            var returnData = new FENMEROImport();
            var serializedMapping = dataAccess.GetImportMapping();
            // A null, empty or whitespace-only mapping counts as no mapping.
            if (string.IsNullOrWhiteSpace(serializedMapping))
            {
                logger.AddMessage(() => string.Format("No map found for brand {0}", dataAccess.CurrentBrandID));
                return null;
            }


            var map = new FENMEROImportMapping();
            // The order of conditions in the loaded map matters below. For a windowset's question
            // groups the first condition to produce a name keeps it, while a later WSID or
            // NumberWide overwrites an earlier one.
            map.LoadSerialization(serializedMapping);
            logger.AddMessage(() => string.Format("Loaded map for brand {0}", dataAccess.CurrentBrandID));

            foreach (var topLevelUnit in nameValues.Units)
            {
                logger.AddMessage(() => "Processing top level unit with id " + topLevelUnit.Id);
                var wsi = ProcessWindowset(topLevelUnit, map, logger);
                if (wsi != null)
                {
                    // A windowset that came back without a window set ID is skipped, which leaves
                    // the counts unequal at the check below.
                    if (wsi.WindowSetID.HasValue)
                    {
                        logger.AddMessage(() => "Found WSID match for top level unit with id " + topLevelUnit.Id);
                        returnData.Windowsets.Add(wsi);
                        continue;
                    }
                }
                logger.AddMessage(()=> "failed to find WSID match for " + topLevelUnit.Id);
            }

            returnData.QuestionGroups.AddRange(ProcessQuestions(nameValues.NameValues, map, logger));
            // The log is written before the count check, so it can list windowsets that the next
            // step removes.
            logger.AddMessage(() => returnData.ToLongString());
            if (returnData.Windowsets.Count != nameValues.Units.Count)
            {
                returnData.Windowsets.Clear();
            }

            return returnData;
        }

        /// <summary>
        /// Builds one windowset from a top-level unit in three steps: it copies the unit's mulling
        /// targets, runs every condition on the unit's own pairs, then runs ProcessQuestions on
        /// each child unit. Only this step sets WindowSetID and NumberWide; child units get
        /// question groups alone.
        /// </summary>
        private FENMEROImportWindowset ProcessWindowset(FENMEROUnit inputUnit, FENMEROImportMapping map, FENMEROUnitImportLog logger)
        {
            FENMEROImportWindowset wsi = new FENMEROImportWindowset();
            wsi.ID = inputUnit.Id;

            if (inputUnit.MullLocations.Count > 0)
            {
                foreach (var mullLoc in inputUnit.MullLocations)
                {
                    FENMEROImportMulling mull = new FENMEROImportMulling();
                    mull.TargetIDs.AddRange(mullLoc.TargetMullIDs);
                    // The input's location is cast straight to MullingSides, so both must use the
                    // same numbering; a value with no matching member passes through unchecked.
                    mull.TargetSide = (MullingSides)mullLoc.TargetMullLocation;

                    wsi.Mulling.Add(mull);
                }
            }
            logger.AddMessage(()=> "Start Processing Conditions");
            foreach (var condition in map.Conditions)
            {
                logger.AddMessage(() => "Processing Condition [" + condition.Name + "]");
                var matchingOutputs = ProcessCondition(condition, inputUnit.NameValues, logger);
                if(matchingOutputs != null && matchingOutputs.Count > 0)
                {
                    foreach (var output in matchingOutputs)
                    {
                        // Outputs are deduplicated by name, ignoring case, against groups already
                        // added, so the first condition to produce a name keeps it. Only outputs
                        // with questions become groups, so an earlier output with no questions
                        // does not block a later one of the same name. An output skipped here also
                        // contributes no WSID or NumberWide.
                        if (wsi.QuestionGroups.Where(i => i.Name.Equals(output.Name, StringComparison.OrdinalIgnoreCase)).Any() == false)
                        {
                            if (output.WindowsetID != null)
                            {
                                // Among outputs that pass the name check, the last to carry a WSID
                                // wins: 5 from one condition and then 9 from a later one leaves 9.
                                wsi.WindowSetID = output.WindowsetID.Value;
                            }

                            if (output.NumberWide != null)
                            {
                                wsi.NumberWide = output.NumberWide.Value;
                            }

                            if (output.Questions != null &&
                               output.Questions.Count > 0)
                            {
                                var group = new FENMEROImportQuestionGroup(output.Name, output.AddedAsFallback, output.NameOfFallback);
                                group.Questions.AddRange(output.Questions);
                                wsi.QuestionGroups.Add(group);
                            }
                        }
                    }
                }
            }


            // Child units get no name deduplication, so a child can hold several groups with the
            // same name.
            foreach (var unit in inputUnit.Units)
            {

                logger.AddMessage(() => "Processing unit " + unit.Id);
                var unitOutPut = new FENMEROImportUnit();
                unitOutPut.ID = unit.Id;
                unitOutPut.QuestionGroups.AddRange(ProcessQuestions(unit.NameValues, map, logger));
                wsi.Units.Add(unitOutPut);
            }
            logger.AddMessage(() => "End processing conditions");
            return wsi;
        }

        /// <summary>
        /// Runs every condition on one set of pairs and keeps only outputs that carry questions,
        /// each as its own group. WSID and NumberWide outputs are dropped here. Groups are not
        /// deduplicated across conditions, so GetGroup finds only the first of two groups with the
        /// same name.
        /// </summary>
        private FENMEROImportQuestionGroups ProcessQuestions(FENMERONameValueDictionary nameValues, FENMEROImportMapping map, FENMEROUnitImportLog logger)
        {
            FENMEROImportQuestionGroups returnData = new FENMEROImportQuestionGroups();
            foreach (var condition in map.Conditions)
            {
                logger.AddMessage(()=> "Processing Condition [" + condition.Name + "]");
                var output = ProcessCondition(condition, nameValues, logger);
                if (output != null && output.Count > 0)
                {
                    foreach (var item in output)
                    {
                        if (item.Questions != null && item.Questions.Count > 0)
                        {
                            var qGroup = new FENMEROImportQuestionGroup(item.Name, item.AddedAsFallback, item.NameOfFallback);
                            qGroup.Questions.AddRange(item.Questions);
                            returnData.Add(qGroup);
                        }
                    }
                }
            }

            return returnData;
        }

        /// <summary>
        /// Returns the output of the first match, in the condition's order, whose inputs are all
        /// met, together with its fallback outputs; the remaining matches are not tried. An empty
        /// set of pairs returns null before any match is tried, so even a match with no inputs does
        /// not fire on it. Null means the condition produced nothing.
        /// </summary>
        private List<ProcessMatchForConditionOutput> ProcessCondition(FENMEROImportCondition condition, FENMERONameValueDictionary nameValues, FENMEROUnitImportLog logger)
        {
            if (nameValues.Count == 0)
            {
                return null;
            }
            foreach (var match in condition.Matches)
            {
                var processedOutput = ProcessMatch(condition, logger, match, nameValues, false);
                // ProcessFoundMatch always returns at least the match's own output, so any match
                // whose inputs are met ends the loop.
                if (processedOutput != null && processedOutput.Count > 0)
                {
                    return processedOutput;
                }
            }

            return null;
        }

        /// <summary>
        /// Each input claims the first pair, in enumeration order, that it accepts and that no
        /// earlier input has claimed, so one pair can satisfy at most one input. The match holds
        /// only when every input has claimed a pair. For example, two inputs that both accept the
        /// name Width, checked against a single Width pair, find 1 of 2 and fail; with no inputs, 0
        /// of 0 is met and the match always applies.
        /// </summary>
        private List<ProcessMatchForConditionOutput> ProcessMatch(FENMEROImportCondition condition, FENMEROUnitImportLog logger, FENMEROImportMatch match, FENMERONameValueDictionary nameValues, bool processingFallback)
        {

            logger.AddMessage(()=> "Processing match [" + match.Name + "]");
            HashSet<string> matches = new HashSet<string>();
            foreach (var imput in match.Inputs)
            {
                foreach (KeyValuePair<string, string> entry in nameValues)
                {
                    if (!matches.Contains(entry.Key) && NameValueMatch(imput, entry.Key, entry.Value, logger))
                    {
                        matches.Add(entry.Key);
                        break; // just move onto the next input
                    }
                }
            }

            if (match.Inputs.Count == matches.Count)
            {
                if (match.Inputs.Count == 0)
                {
                    logger.AddMessage(()=> "match [" + match.Name + "] has no inputs and was treated as 'always apply'");
                }
                logger.AddMessage(()=> string.Format("match [{0}] conditions where met ({1})", match.Name, matches.Count));
                return ProcessFoundMatch(condition, logger, match, nameValues, processingFallback);
            }
            logger.AddMessage(()=> string.Format("match [{0}] conditions where not met. Found {1} of {2}", match.Name, matches.Count, match.Inputs.Count));
            return null;

        }

        /// <summary>
        /// Builds this match's own output first. If the match names a fallback, that fallback goes
        /// through ProcessMatch, so its own inputs must also be met. The fallback is followed
        /// whenever its name is set and found, not only when this match produced nothing. Its
        /// outputs are appended after this match's output, skipping any whose name is already
        /// present (ignoring case), and they come back with AddedAsFallback set.
        /// </summary>
        private List<ProcessMatchForConditionOutput> ProcessFoundMatch(FENMEROImportCondition condition, FENMEROUnitImportLog logger, FENMEROImportMatch match, FENMERONameValueDictionary nameValues, bool processingFallback)
        {
            List<ProcessMatchForConditionOutput> outputs = new List<ProcessMatchForConditionOutput>();
            var output = ProcessMatchForCondition(match, logger, match.UseFallBackOnOutputFailure, processingFallback, nameValues);
            outputs.Add(output);
            if (string.IsNullOrWhiteSpace(match.UseFallBackOnOutputFailure) == false)
            {
                // The fallback is looked up by name, ignoring case, among the same condition's
                // matches only; the first with that name is used.
                var nextMatch = condition.Matches.Where(i => i.Name.Equals(match.UseFallBackOnOutputFailure, StringComparison.OrdinalIgnoreCase)).FirstOrDefault();
                // Created lazily because a ThreadStatic field initializer would run on one thread
                // only.
                if (fallbackChain == null)
                {
                    fallbackChain = new HashSet<FENMEROImportMatch>();
                }
                if (nextMatch != null)
                {
                    logger.AddMessage(()=> "match [" + match.Name + "] has a fallback - processing " + match.UseFallBackOnOutputFailure);
                    // The fallback is checked against its own inputs, and its own fallback is
                    // followed in turn, so a chain of fallbacks is walked; a match already on the
                    // chain is not followed again.
                    List<ProcessMatchForConditionOutput> fallBackOutputData = null;
                    // The current match stays on the set only while its fallback runs, and finally
                    // removes it even if that throws, so nothing is left over for later lines on
                    // this thread. For a chain A to B to A: processing A puts A on the set, B is
                    // processed, and B's fallback A is found on the set and skipped.
                    if (nextMatch != match && fallbackChain.Contains(nextMatch) == false)
                    {
                        fallbackChain.Add(match);
                        try
                        {
                            fallBackOutputData = ProcessMatch(condition, logger, nextMatch, nameValues, true);
                        }
                        finally
                        {
                            fallbackChain.Remove(match);
                        }
                    }
                    if (fallBackOutputData != null && fallBackOutputData.Count > 0)
                    {
                        foreach (var data in fallBackOutputData)
                        {
                            if (outputs.Any(i => i.Name.Equals(data.Name, StringComparison.OrdinalIgnoreCase)) == false)
                            {
                                outputs.Add(data);
                            }
                        }
                    }
                }
                else
                {
                    logger.AddMessage(()=> "match [" + match.Name + "] has a fallback [" + match.UseFallBackOnOutputFailure + "] but it was not found");
                }
            }
            return outputs;
        }

        /// <summary>
        /// Result of one met match: its questions, plus a WSID and NumberWide that stay null unless
        /// an output sets them. Name is the match's name and becomes the group name; NameOfFallback
        /// is that match's own fallback name.
        /// </summary>
        class ProcessMatchForConditionOutput
        {
            public ProcessMatchForConditionOutput(string name, bool addedAsFallback, string nameOfFallback)
            {
                Name = name;
                NameOfFallback = nameOfFallback;
                AddedAsFallback = addedAsFallback;
                Questions = new FENMEROImportQuestions();
            }

            public int? WindowsetID { get; set; }

            public int? NumberWide { get; set; }

            public FENMEROImportQuestions Questions { get; }

            public string Name { get; }

            public bool AddedAsFallback { get; }

            public string NameOfFallback { get; }

            public bool UseFallbackOnFailure
            {
                get
                {
                    return string.IsNullOrWhiteSpace(NameOfFallback) == false;
                }
            }
        }

        /// <summary>
        /// Applies the match's outputs in order. An output that names a source pair throws if that
        /// pair is absent, even when its value type is UseSpecifiedValue and the read value would
        /// go unused. SetNumberWide and SetWSID parse the value as an integer and throw on anything
        /// else, and a later output of either kind overwrites an earlier one. Output handling
        /// values outside these three cases are ignored.
        /// </summary>
        private ProcessMatchForConditionOutput ProcessMatchForCondition(FENMEROImportMatch match, FENMEROUnitImportLog logger, string fallbackName, bool processingFallback, FENMERONameValueDictionary nameValues)
        {
            ProcessMatchForConditionOutput returnData = new ProcessMatchForConditionOutput(match.Name, processingFallback, fallbackName);
            logger.AddMessage(()=> "Creating output for match [" + match.Name + "]");
            foreach (var output in match.Outputs)
            {
                string matchedValueFromInput = string.Empty;
                if (string.IsNullOrWhiteSpace(output.Value.ValueTypeSourceName) == false)
                {
                    if (nameValues.ContainsKey(output.Value.ValueTypeSourceName) == false)
                    {
                        throw new Exception(string.Format("Failed to find {0}, which was specified as the input value for output {1}", output.Value.ValueTypeSourceName, output.Name));
                    }
                    matchedValueFromInput = nameValues[output.Value.ValueTypeSourceName];
                }
                switch (output.OutputHandling)
                {
                    case FENMEROImportSpecialOutputValues.SetQuestion:
                        var question = new FENMEROImportQuestion(output.ID,
                            output.ParentID,
                            output.Name.Name,
                            GetValueFromValue(output.Value, matchedValueFromInput),
                            output.QuestionClass.Select(i => (QuestionClass)i).ToList(),
                            output.ApplyType,
                            output.Name.MatchType,
                            output.Value.MatchType,
                            output.SectionType != null ? (QuestionSectionType?)output.SectionType.Value : null);
                        returnData.Questions.Add(question);
                        logger.AddMessage(() => "Added question " + question.ToLongString());
                        break;
                    case FENMEROImportSpecialOutputValues.SetNumberWide:
                        string number = GetValueFromValue(output.Value, matchedValueFromInput);
                        // For example, source name Width with pair Width=3 under UseSourceValue
                        // gives NumberWide 3.
                        returnData.NumberWide = int.Parse(number);
                        logger.AddMessage(() => string.Format("Set numberwide to {0}", returnData.NumberWide.Value));
                        break;
                    case FENMEROImportSpecialOutputValues.SetWSID:
                        string wsid = GetValueFromValue(output.Value, matchedValueFromInput);
                        returnData.WindowsetID = int.Parse(wsid);
                        logger.AddMessage(() => string.Format("Set WSID to {0}", returnData.WindowsetID.Value));
                        break;
                }
            }
            return returnData;
        }

        /// <summary>
        /// UseSpecifiedValue returns the configured value; UseSourceValue returns the raw value read from the
        /// named source pair.
        /// </summary>
        private string GetValueFromValue(FENMEROImportOutputValue value, string matchedValueFromInput)
        {
            // Any other value type reaches the exception below.
            switch (value.ValueType)
            {
                case FENMEROImportValueTypes.UseSpecifiedValue:
                    return value.Value;
                case FENMEROImportValueTypes.UseSourceValue:
                    return matchedValueFromInput;
            }
            throw new NotImplementedException(string.Format("input type {0} was not correctly handled", value.ValueType));
        }

        /// <summary>
        /// The name is tested first with the three-argument StringMatches, so a name match type of
        /// LessThan, GreaterThan or Range throws ArgumentException rather than returning false. The
        /// value is tested only when the name matches, and the input's match values are passed for
        /// the numeric types. The branches below only choose a log message; they never change the
        /// result.
        /// </summary>
        private bool NameValueMatch(FENMEROImportInput input, string name, string value, FENMEROUnitImportLog logger)
        {
            if (StringMatches(name, input.Name.Value, input.Name.MatchType))
            {
                logger.AddMessage(() => string.Format("Name Matched: [{0}] matched on [{1}] using match type of {2}", name, input.Name.Value, input.Name.MatchType));
            }
            else
            {
                return false;
            }

            var returnVal = StringMatches(value, input.Value.Value, input.Value.MatchType, input.Value.MatchValue1, input.Value.MatchValue2);
            if (returnVal)
            {
                if(string.IsNullOrWhiteSpace(input.Value.MatchValue1) && string.IsNullOrWhiteSpace(input.Value.MatchValue2))
                {
                    logger.AddMessage(() => string.Format("Value Matched: [{0}] matched on [{1}] using match type of {2}", value, input.Value.Value, input.Value.MatchType));
                    return returnVal;
                }
                if(string.IsNullOrWhiteSpace(input.Value.MatchValue1) == false && string.IsNullOrWhiteSpace(input.Value.MatchValue2) == false)
                {
                    logger.AddMessage(() => string.Format("Value Matched: [{0}] matched using match type of {1} with match values of [{2}] and [{3}]", value, input.Value.MatchType, input.Value.MatchValue1, input.Value.MatchValue2));
                    return returnVal;
                }

                logger.AddMessage(() => string.Format("Value Matched: [{0}] matched using match type of {1} with match value of [{2}]", value, input.Value.MatchType, input.Value.MatchValue1));

            }
            
            return returnVal;
        }

        /// <summary>
        /// For match types that need no match values; the numeric types are refused because they
        /// would pass empty match values to decimal.Parse, which throws FormatException.
        /// </summary>
        public static bool StringMatches(string valueToCheck, string inputValue, FENMEROImportMatchTypes matchType)
        {

            if (matchType == FENMEROImportMatchTypes.LessThan || matchType == FENMEROImportMatchTypes.GreaterThan || matchType == FENMEROImportMatchTypes.Range)
            {
                throw new ArgumentException(string.Format("{0} has been passed with invalid arguments; either valuematch was not specified",
                    matchType));
            }
            return StringMatches(valueToCheck, inputValue, matchType, string.Empty, string.Empty);
        }

        /// <summary>
        /// Exact and Matched behave the same, and text comparisons are ordinal and ignore case.
        /// LessThan and GreaterThan compare the checked value with valueMatch1, not inputValue, and
        /// are strict, so 5 against 5 fails both. Range is inclusive: 10 to 20 accepts 10 and 20
        /// but not 20.5. Numbers are read with decimal.Parse under the current culture, so a
        /// non-numeric value or bound throws FormatException instead of returning false. Unknown
        /// match types return false.
        /// </summary>
        public static bool StringMatches(string valueToCheck, string inputValue, FENMEROImportMatchTypes matchType, string valueMatch1, string valueMatch2)
        {
            switch (matchType)
            {
                case FENMEROImportMatchTypes.Any:
                    {
                        return true;
                    }
                case FENMEROImportMatchTypes.Exact:
                case FENMEROImportMatchTypes.Matched:
                    {
                        // A null valueToCheck throws here and in the StartsWith and EndsWith cases;
                        // Contains uses the null-tolerant extension instead.
                        if (valueToCheck.Equals(inputValue, StringComparison.OrdinalIgnoreCase))
                        {
                            return true;
                        }
                        break;
                    }
                case FENMEROImportMatchTypes.StartsWith:
                    {
                        // An empty inputValue matches every string under StartsWith, EndsWith and
                        // Contains.
                        if (valueToCheck.StartsWith(inputValue, StringComparison.OrdinalIgnoreCase))
                        {
                            return true;
                        }
                        break;
                    }
                case FENMEROImportMatchTypes.EndsWith:
                    {
                        if (valueToCheck.EndsWith(inputValue, StringComparison.OrdinalIgnoreCase))
                        {
                            return true;
                        }
                        break;
                    }
                case FENMEROImportMatchTypes.Contains:
                    {
                        if (valueToCheck.Contains(inputValue, StringComparison.OrdinalIgnoreCase))
                        {
                            return true;
                        }
                        break;
                    }
                case FENMEROImportMatchTypes.LessThan:
                case FENMEROImportMatchTypes.GreaterThan:
                    {
                        decimal inputMatchDecimal = decimal.Parse(valueMatch1);
                        decimal valueDecimal = decimal.Parse(valueToCheck);
                        bool matched = false;
                        if (matchType == FENMEROImportMatchTypes.GreaterThan)
                        {
                            matched = valueDecimal > inputMatchDecimal;
                        }
                        else if (matchType == FENMEROImportMatchTypes.LessThan)
                        {
                            matched = valueDecimal < inputMatchDecimal;
                        }
                        return matched;
                    }
                case FENMEROImportMatchTypes.Range:
                    {
                        decimal inputMin = decimal.Parse(valueMatch1);
                        decimal inputMax = decimal.Parse(valueMatch2);

                        decimal valueDecimal = decimal.Parse(valueToCheck);
                        if (valueDecimal >= inputMin && valueDecimal <= inputMax)
                        {
                            return true;
                        }
                        break;
                    }

            }

            return false;
        }
    }
}
