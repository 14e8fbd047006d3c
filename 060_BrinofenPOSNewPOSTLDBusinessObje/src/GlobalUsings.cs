// Brinofen.POS.Common (009) holds an obsolete SalesRecordType beside 013's: the TLD files mean 013's.
global using SalesRecordType = Brinofen.BusinessObjects.LiveLink.SalesRecordType;
