/*
 * Decides whether AB test codes or action codes are active and records each decision in a codes
 * collection, so later questions get the same answer. A clone of the starting codes is kept so
 * that Reset can restore them. Unrecorded codes are decided by running test expressions through
 * the query broker. Tests are looked up by action code in a lazily built dictionary that clones
 * share, and deserialized tests are cached process-wide. While any active code exists, newly seen
 * tests are recorded Inactive and are not evaluated.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.Runtime.Caching;
using ApplicationQuery.Broker;
using ABTestLib;

namespace ZALDETIA.CommonLibrary.ABTesting
{
	public class ABTestEvaluator
	{
		/// <summary>
		/// The caller's collection itself, not a copy; every AddTestCode changes the caller's
		/// object.
		/// </summary>
		private ABTestCodeCollection _codes;
		private ABTestDefinitionCollection _definitions;
		/// <summary>
		/// Snapshot restored by Reset.
		/// </summary>
		private ABTestCodeCollection _originalCodes;
		private ApplicationQuery.Broker.IQueryBroker _broker;

		/// <summary>
		/// Stays null unless both definitions and broker were given to the constructor.
		/// </summary>
		private Lazy<Dictionary<string, ABTestDefinition[]>> _testsByAction;

		public ABTestEvaluator(ABTestCodeCollection evaluatedCodes, ABTestDefinitionCollection testDefinitions, ApplicationQuery.Broker.IQueryBroker broker)
		{
			if (evaluatedCodes == null)
				throw new ArgumentNullException("evaluatedCodes");

			_originalCodes = evaluatedCodes.Clone();
			_codes = evaluatedCodes;
			_definitions = testDefinitions;
			_broker = broker;

			if (_definitions != null && _broker != null)
				CreateTestByActionLookup();
		}

		/// <summary>
		/// Returns a copy of the ABTestEvaluator with the SESSION-level AB Test Data copied over
		/// </summary>
		/// <returns></returns>
		public ABTestEvaluator Clone()
		{
			// The clone's Reset returns to the codes as they were at cloning time, because the
			// constructor snapshots the copy it receives.
			return new ABTestEvaluator(_codes.Clone(), _definitions, _broker)
			{
				_testsByAction = _testsByAction
			};
		}

		/// <summary>
		/// Returns a copy of the ABTestEvaluator with the SESSION-level AB Test Data copied over and swapping
		/// the IQueryBroker with the one that's passed in.
		/// </summary>
		/// <returns></returns>
		public ABTestEvaluator Clone(IQueryBroker broker)
		{
			var clone = new ABTestEvaluator(_codes.Clone(), _definitions, broker);
			// Unlike the other overload, this keeps the lookup the constructor built when this
			// evaluator has none.
			if (_testsByAction != null)
				clone._testsByAction = _testsByAction;
			return clone;
		}

		public ABTestCodeCollection GetActiveCodes()
		{
			// A copy, so callers cannot alter recorded decisions.
			return _codes.Clone();
		}

		public bool IsActionCodeActive(String actionCode)
		{
			var testResult = _codes.GetTestCodeGroupForActionCode(actionCode);

			// A decision already recorded wins over any evaluation.
			if (testResult.HasValue)
				return testResult.Value == ABTestGroup.Active;

			// no test codes exist; evaluate actionCode
			if (_testsByAction == null || _broker == null)
				return false; // no access to expressions

			bool hasActiveCode = _codes.HasActiveCode;

			bool result = false;

			ABTestDefinition[] tests;
			// An action with no definitions returns false and records nothing.
			if (_testsByAction.Value.TryGetValue(actionCode, out tests)) {
				// Every test for the action is recorded Inactive.
				if (hasActiveCode) {
					for (int i = 0; i < tests.Length; i++) {
						_codes.AddTestCode(tests[i].Code, tests[i].ActionCode, ABTestGroup.Inactive, ABTestGroupReason.None);
					}

					return false; // can't have two active actions defined
				} else {
					if (tests.Length == 1) {
						ABTestDefinition d = tests[0];
						var evalResult = EvaluateTest(d);
						if (evalResult.HasValue)
							return evalResult.Value;
					} else if (tests.Length > 1) {
						// pick the tests in random order until one gives a result
						var weights = Enumerable.Repeat<double>(1, tests.Length).ToArray(); // even weighting
						for (var x = 0; x < tests.Length; x++) {
							int nextTest = ABTestLib.CategoricalSampler.Sample(weights).First();
							weights[nextTest] = 0;
							var evalResult = EvaluateTest(tests[nextTest]);
							if (evalResult.HasValue)
								return evalResult.Value;
						}
					}
				}
			}

			// Reached when no test was in its date range or gave a decision; false is returned and
			// nothing is recorded.
			return result;
		}

		public bool IsTestCodeActive(String testCode)
		{
			var testResult = _codes.GetTestCodeGroup(testCode);
			if (testResult.HasValue)
				return testResult.Value == ABTestGroup.Active;

			// no test codes exist; evaluate testCode
			if (_definitions == null || _broker == null)
				return false; // no access to expressions

			bool hasActiveCode = _codes.HasActiveCode;

			bool result = false;

			ABTestDefinition definition;
			// An unknown code returns false and is not recorded.
			if (_definitions.TryGetValue(testCode, out definition)) {
				if (hasActiveCode) {
					//define code as inactive, but do not check expression
					_codes.AddTestCode(definition.Code, definition.ActionCode, ABTestGroup.Inactive, ABTestGroupReason.None);
					return false;
				} else {
					// Unlike the action path, this path ignores start and end dates and does not
					// use the cache. Active stays Active, Inactive is recorded as Control, and any
					// other outcome is recorded as Inactive.
					var test = ABTest.LoadSerialization(definition.TestDefinition);
					ABTestLib.ABTestGroup rslt = test.Evaluate(_broker);
					if (rslt == ABTestLib.ABTestGroup.Active) {
						_codes.AddTestCode(test.Code, test.ActionCode, ABTestGroup.Active, ABTestGroupReason.None);
						result = true;
					} else if (rslt == ABTestLib.ABTestGroup.Inactive) {
						_codes.AddTestCode(test.Code, test.ActionCode, ABTestGroup.Control, ABTestGroupReason.None);
					} else {
						_codes.AddTestCode(test.Code, test.ActionCode, ABTestGroup.Inactive, ABTestGroupReason.None);
					}
				}
			}

			return result;
		}

		public void ReplaceBroker(IQueryBroker broker)
		{
			_broker = broker;
		}

		public void Reset()
		{
			// Clearing before merging leaves exactly the codes the evaluator started with.
			_codes.Clear();
			_codes.Merge(_originalCodes);
		}

		private void CreateTestByActionLookup()
		{
			_testsByAction = new Lazy<Dictionary<string, ABTestDefinition[]>>(() => {
				// Built once, on the first access to Value; definitions that share an ActionCode
				// end up in one array.
				return _definitions.Cast<ABTestDefinition>().GroupBy(d => d.ActionCode).Select(g => g).ToDictionary(k => k.Key, e => e.ToArray());
			});
		}

		private bool? EvaluateTest(ABTestDefinition definition)
		{
			// Dates are compared by day, start inclusive and end exclusive: a test whose EndDate
			// is today is not run.
			var now = DateTime.Today;
			if (definition.StartDate <= now && (definition.EndDate == null || definition.EndDate > now)) {
				var test = GetTest(definition);

				ABTestLib.ABTestGroup rslt = test.Evaluate(_broker);
				// Inactive is recorded as Control and returns false. Any other outcome records
				// nothing and returns null, so the caller goes on to another test.
				if (rslt == ABTestLib.ABTestGroup.Active) {
					_codes.AddTestCode(test.Code, test.ActionCode, ABTestGroup.Active, ABTestGroupReason.None);
					return true;
				} else if (rslt == ABTestLib.ABTestGroup.Inactive) {
					_codes.AddTestCode(test.Code, test.ActionCode, ABTestGroup.Control, ABTestGroupReason.None);
					return false;
				}
			}

			return null; // test result unknown
		}

		private ABTest GetTest(ABTestDefinition definition)
		{
			Lazy<ABTest> newEntry = new Lazy<ABTest>(() => {
				return ABTest.LoadSerialization(definition.TestDefinition);
			});
			MemoryCache mc = MemoryCache.Default;

			// AddOrGetExisting returns null when this entry was just added, so the fallback uses
			// newEntry. The cache is keyed by test code with a 15-minute sliding expiry, and Lazy
			// deserializes each entry once.
			object entry = mc.AddOrGetExisting("ABTestObject::" + definition.Code, newEntry, new CacheItemPolicy() { SlidingExpiration = TimeSpan.FromMinutes(15) });
			Lazy<ABTest> lazyTest = entry as Lazy<ABTest> ?? newEntry;

			return lazyTest.Value;
		}
	}
}
