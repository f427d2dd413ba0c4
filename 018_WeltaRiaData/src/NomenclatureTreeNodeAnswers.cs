/*
 * A named list of Guid answer IDs that adds nothing to List<Guid> beyond its type name.
 */
using System;
using System.Collections.Generic;

namespace WeltaRia.Data
{
    public class NomenclatureTreeNodeAnswers : List<Guid>
    {
    }
}
