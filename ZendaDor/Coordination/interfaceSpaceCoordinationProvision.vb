Namespace Coordination
#Disable Warning BC42300 ' XML comment block must immediately precede the language element to which it applies.
''' <summary>
''' ''' 1.1.3 Satellite Networks Requiring submission of advance publication (published under No. S9.1) ASM
''' 1.1.5 Satellite Networks not subject to coordination (published under Section III of Article S9) ASM
''' 1.1.6 Satellite Networks for which coordination is deemed to have been effected (published under Section IV of Article S9) ASM
''' 1.1.8 Satellites for which coordination has been effected or is not required under the provisions of Nos. 9.17 and 9.18 (published under Section V of Article S9) ASM
'''  1.1.11 Satellite Networks for which coordination has been effected or is not required under the provisions of and Nos. 9.27 and 9.36 (published under Section VII of Article S9) ASM
''' </summary>
#Enable Warning BC42300 ' XML comment block must immediately precede the language element to which it applies.
''' <summary>
''' Exposes the coordination provision of a network. The summary above lists the publication
''' sections it covers, from advance publication to Section VII of Article S9.
''' </summary>
Public Interface interfaceSpaceCoordinationProvision
    ReadOnly Property SpaceProvision As Space_Coordination_Provision
End Interface
End Namespace
