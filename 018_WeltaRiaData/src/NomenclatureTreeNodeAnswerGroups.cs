/*
 * A named list of NomenclatureTreeNodeAnswers, so each entry is itself a list of answer Guids.
 */
using System.Collections.Generic;

namespace WeltaRia.Data
{
    public class NomenclatureTreeNodeAnswerGroups : List<NomenclatureTreeNodeAnswers>
    {
    }
}
