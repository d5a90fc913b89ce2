''' <summary>
''' Values are implicit from 0 in declaration order, so Normal is 0 and Recessed is 1.
''' </summary>
Public Enum ECTMaterialAddonsMaterialBinderType
    Normal
    Recessed
End Enum

''' <summary>
''' Values are implicit from 0 in declaration order, e.g. AIR is 7. Inserting or reordering members
''' changes the numbers of all members after that point.
''' </summary>
Public Enum ECTMaterialAddonsMaterialType
    ISOLATION  'Dämmstoff
    BRICK  'Mauerziegel
    WOOD  'Holz
    PLASTER  'Putz
    WINDOWS  'Fenster
    DOOR  'Türe
    ENVIRONMENTALLY_COMPATIBLE  'Umweltverträglich
    AIR  'Luft
    CONCRETE  'Beton
    MATERIAL_FOR_WALLS  'Stoff für Wände
    MATERIAL_FOR_FLOOR  'Stoff für Böden
    MATERIAL_FOR_SLABS  'Stoff für Decken
    MATERIAL_FOR_ROOFS  'Stoff für Dächer
    TRANSPARENT_ISOLATION  'Transparente Wärmedämmung
    GLAS  'Glas
    FRAME  'Rahmen
    METAL  'Metall
    ISOLATING_GLAZING  'wärmedämmende Verglasung
    ECO_BALANCED_PROPERTIES_AVALIABLE  '<!--Baustoff mit ausgewogenen Eigenschaften verfügbar-->
    ECO_BALANCED_BENCHMARK  '<!--Baustoff mit ausgewogenen Eigenschaften Bestwert-->
    ECO_BALANCED_PRODUCT  '<!--Baustoff mit ausgewogenen Eigenschaften Produkt-->
    NON_VENTILATED_AIR_SPACE_LENGTH_WIDTH_MORE_THAN_10_TIMES_THICKNESS  '<!--Nicht belüfteter Luftraum Länge+Breite > 10xDicke-->
    NON_VENTILATED_AIR_SPACE_SMALL_OR_DEVIDED  '<!--Nicht belüfteter Luftraum klein oder unterteilt-->
    INSULATION_WITH_BINDERS_POSSIBLE  '<!--Dämmstoff mit Bindern möglich-->
    VERTICAL_AIR_LAYER  '<!--Vertikale Luftschicht-->
    HORIZONTAL_AIR_LAYER_WITH_HEAT_FLOW_UPWARDS  '<!--Horizontale Luftschicht Wärmestrom aufwärts-->
    HORIZONTAL_AIR_LAYER_WITH_HEAT_FLOW_DOWNWARDS  '<!--Horizontale Luftschicht Wärmestrom abwärts-->
End Enum
