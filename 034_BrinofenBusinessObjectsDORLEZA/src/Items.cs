using System.Xml.Serialization;

namespace Brinofen.BusinessObjects.DORLEZA
{
}
