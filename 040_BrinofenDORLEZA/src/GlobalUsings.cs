// The session command response 040 writes is 022's Brinofen.BusinessObjects.SessionCommandResponse (the files import
// Brinofen.BusinessObjects.LiveLink, as 062 aliases it).
global using SessionCommandResponse = Brinofen.BusinessObjects.SessionCommandResponse;
